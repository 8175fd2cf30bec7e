Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' COM finds this class through the ProgId and Guid below; the connector type it forwards to is
''' named separately in Process.
''' </summary>
<Guid("78BF6294-F022-4DEC-9794-385F60923B49"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.CreateOrderHook")> _
   Public Class CreateOrderHook
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        ' The session is the only constructor argument. The type name is matched case-sensitively,
        ' and the connector object's Process result becomes this hook's answer.
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.CreateOrderHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
