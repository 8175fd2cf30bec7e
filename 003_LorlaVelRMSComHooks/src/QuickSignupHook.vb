Imports System.Reflection
Imports LorlaVel.RMSHooks
Imports System.Runtime.InteropServices

''' <summary>
''' Exposes a COM-registered object whose Process call hands the session to a new
''' QuickSignupHookImpl and returns its Boolean result.
''' </summary>
<Guid("B12E988E-F629-436c-B4EC-813D295281A4"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.QuickSignupHook")> _
   Public Class QuickSignupHook
    Private session As Object
    Public Function Process(session As Object) As Boolean
        ' The implementation instance is created per call and not kept afterwards.
        Return New QuickSignupHookImpl(session).Process()
    End Function
End Class
