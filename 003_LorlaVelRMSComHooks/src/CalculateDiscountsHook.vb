Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("BF35FF74-86E9-4209-8E9C-B1EC1C94636A"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.CalculateDiscountsHook")> _
   Public Class CalculateDiscountsHook
    ''' <summary>
    ''' The session goes to the connector's CalculateDiscountsHook constructor. If the type name is
    ''' not found, CreateInstance gives Nothing and the Process call throws to the COM caller.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.CalculateDiscountsHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
