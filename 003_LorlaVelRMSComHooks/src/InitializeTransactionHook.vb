Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("665D5ED4-98A0-4DD8-AAC5-76DD799D58DF"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.InitializeTransactionHook")> _
   Public Class InitializeTransactionHook
    ''' <summary>
    ''' Runs InitializeTransactionHookImpl, made new for this call from the session, and hands its
    ''' Boolean result back to the COM caller.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New InitializeTransactionHookImpl(session).Process()
    End Function
End Class
