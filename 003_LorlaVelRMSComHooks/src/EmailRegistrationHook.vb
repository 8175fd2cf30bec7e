Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("6ED42D38-C82C-4308-B75A-65C210F885BB"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.EmailRegistrationHook")> _
   Public Class EmailRegistrationHook
    ''' <summary>
    ''' Each call makes a fresh EmailRegistrationHookImpl on the session and returns its Process
    ''' result, so nothing carries between calls.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New EmailRegistrationHookImpl(session).Process()
    End Function
End Class
