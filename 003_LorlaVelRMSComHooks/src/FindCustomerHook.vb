Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("9D3E01A6-AD21-4C8C-BE64-618A45922318"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.FindCustomerHook")> _
   Public Class FindCustomerHook
    ''' <summary>
    ''' Builds a new connector FindCustomerHook from the session on every call and returns its
    ''' Process result. An unknown type name yields Nothing, and the call then throws.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.FindCustomerHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
