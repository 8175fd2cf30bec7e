''' <summary>
''' Declares a class with no members and no behavior of its own.
''' </summary>
Public Class SubmitLoyaltyAsync

End Class
