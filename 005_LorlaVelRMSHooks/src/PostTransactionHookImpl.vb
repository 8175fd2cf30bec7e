' Post-transaction hook that only logs its processing time from a start taken just before, then
' returns True.
Imports LorlaVel.POSConnector.RMS

Public Class PostTransactionHookImpl
    Inherits BaseHookImpl

    Public Sub New(session As Object)
        MyBase.New(CompositeRoot.Client, session)
    End Sub

    Public Function Process(session As Object) As Boolean
        Dim start As DateTime = DateTime.Now
        LogProcessTime("PostTransactionHook", start)

        Return True

    End Function
End Class
