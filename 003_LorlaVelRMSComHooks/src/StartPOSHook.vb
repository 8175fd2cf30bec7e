Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("D4E893D7-7186-4BB8-A12E-45B6EE5DEB89"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.StartPOSHook")> _
   Public Class StartPOSHook
    ''' <summary>
    ''' Creates StartPOSHookImpl on the session for this call and passes its Process result back to
    ''' COM.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New StartPOSHookImpl(session).Process()
    End Function
End Class
