Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("5B434D22-962E-43AB-BB7A-FFDDC5256356"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.RecordVisitHook")> _
   Public Class RecordVisitHook
    ''' <summary>
    ''' Each call makes a fresh connector RecordVisitHook from the session and returns its Process
    ''' result. A type name that is not found gives Nothing, and the call throws.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.RecordVisitHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
