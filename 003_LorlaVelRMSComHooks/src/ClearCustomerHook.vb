' COM-visible hook entry point that forwards each Process call to a clear-customer handler,
' created by reflection from the connector assembly, and returns its Boolean result.
Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("053C309B-FB35-4BC9-9583-38F061233F57"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.ClearCustomerHook")> _
   Public Class ClearCustomerHook
    Private session As Object
    Public Function Process(session As Object) As Boolean
        ' The session is the only constructor argument; the handler's Process is then resolved
        ' late-bound, and the type name is matched case-sensitively.
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.ClearCustomerHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
