''' <summary>
''' A marquee wait dialog with no control box, so the user cannot close it.
''' </summary>
Public Class ProgressForm

End Class
