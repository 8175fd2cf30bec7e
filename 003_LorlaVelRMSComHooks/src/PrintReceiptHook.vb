Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("88D0D248-9DC9-4831-86D4-86F9828E7672"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.PrintReceiptHook")> _
   Public Class PrintReceiptHook
    ''' <summary>
    ''' Creates PrintReceiptHookImpl on the session for this call only and returns the result of its
    ''' Process.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New PrintReceiptHookImpl(session).Process()
    End Function
End Class
