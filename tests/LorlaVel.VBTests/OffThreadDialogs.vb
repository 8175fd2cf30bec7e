Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Closes the next dialog that opens, as a person would, when the hook shows it from a worker
''' thread (inside AsyncHelper.RunSync) while the thread that called the hook waits, so FormDriver's
''' timer on that thread can't tick.
''' </summary>
Friend NotInheritable Class OffThreadDialogs
    Implements IDisposable

    Private ReadOnly _watcher As Thread
    Private _stop As Boolean

    ''' <summary>The type name of the dialog closed, Nothing until one was.</summary>
    Public Closed As String

    Public Sub New()
        _watcher = New Thread(AddressOf Watch) With {.IsBackground = True}
        _watcher.Start()
    End Sub

    Private Sub Watch()
        Do While Not _stop AndAlso Closed Is Nothing
            Thread.Sleep(50)
            Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.IsHandleCreated)
            If dialog IsNot Nothing Then
                Closed = dialog.GetType().Name
                dialog.BeginInvoke(New MethodInvoker(AddressOf dialog.Close))
            End If
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _stop = True
        _watcher.Join()
    End Sub
End Class
