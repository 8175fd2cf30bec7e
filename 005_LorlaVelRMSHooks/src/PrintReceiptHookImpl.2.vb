Public Class PrintReceiptHookImpl
    Inherits BaseHookImpl

    ''' <summary>
    ''' A service error from CommitAsync propagates to the awaiting caller, uncaught here.
    ''' </summary>
    Private Async Function CommitCartAsync() As Task
        Dim cartCommitment = Await BuildCartCommitment(True)
        Await LoyaltyClient.Service.CartResource.CommitAsync(cartCommitment)
    End Function

End Class
