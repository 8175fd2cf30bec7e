Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("B12E988E-F629-436c-B4EC-813D295281A4"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.QuickSignupHook")> _
   Public Class QuickSignupHook
    Private session As Object
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        ' The type name is matched case-sensitively because ignoreCase is False, so a renamed
        ' handler class fails only at run time.
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.QuickSignupHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
