Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("43939B7B-DFD5-4194-B827-9C680BAB0A3C"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.POSConnectorHook")> _
   Public Class POSConnectorHook
    ''' <summary>
    ''' Each press makes a new POSConnectorHookImpl on the session and returns whatever its Process
    ''' reports.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New POSConnectorHookImpl(session).Process()
    End Function
End Class
