Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("CCBDF3A3-D69D-47C6-87EC-469ADAC2CB96"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.SalesTransactionOptionsHook")> _
   Public Class SalesTransactionOptionsHook
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        ' Unlike most of the forwarding hooks, the connector type created here carries the Impl
        ' suffix. It is built from the session, and its Process result is returned late-bound.
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.SalesTransactionOptionsHookImpl", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
