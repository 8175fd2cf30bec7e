Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("05E2387F-0540-4747-9203-3FF8ECED73D7"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.TenderHook")> _
   Public Class TenderHook
    ''' <summary>
    ''' Forwards the session to a new connector TenderHook per call and returns its Process result.
    ''' The name lookup is case-sensitive.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.TenderHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
