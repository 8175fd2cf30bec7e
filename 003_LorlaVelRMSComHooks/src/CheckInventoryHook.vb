Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("942B649C-8F25-424C-922D-80C59BA57D16"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.CheckInventoryHook")> _
   Public Class CheckInventoryHook
    ''' <summary>
    ''' Each call asks for the connector assembly by name and makes a fresh CheckInventoryHook
    ''' there, so no state is kept between calls; its Process result is returned.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.CheckInventoryHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
