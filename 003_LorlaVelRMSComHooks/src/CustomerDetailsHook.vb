' Exposes a customer-details hook to COM callers: it instantiates the connector assembly's
' matching handler with the session and relays that handler's Boolean Process result.
Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("F37278AC-5A20-4007-93FF-D3566FE2FA03"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.CustomerDetailsHook")> _
   Public Class CustomerDetailsHook
    Private session As Object
    Public Function Process(session As Object) As Boolean
        ' Wraps the session as the single argument that CreateInstance passes to the handler's
        ' constructor.
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.CustomerDetailsHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
