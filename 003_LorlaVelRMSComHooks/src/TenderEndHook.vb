Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("C3B25E94-545E-4850-9028-C363EFA666A4"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.TenderEndHook")> _
   Public Class TenderEndHook
    ''' <summary>
    ''' A fresh TenderEndHookImpl is made per call from the session; its Process result is the
    ''' return value.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New TenderEndHookImpl(session).Process()
    End Function
End Class
