' COM-visible configure hook that creates its handler by reflection from the connector assembly,
' passes the session to its constructor, and returns that handler's Process result.
Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("56365018-2BCC-4769-A2BF-33BB8F6F5063"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.ConfigureHook")> _
   Public Class ConfigureHook
    Private session As Object
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        ' The type name lookup is case-sensitive, and Process is bound at run time.
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.ConfigureHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
