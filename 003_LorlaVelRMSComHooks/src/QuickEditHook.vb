' Constructs QuickEditHookImpl directly with the session, without loading the connector assembly
' by reflection, and returns its Process result to COM callers.
Imports System.Reflection
Imports LorlaVel.RMSHooks
Imports System.Runtime.InteropServices

<Guid("EE92FFA0-61EC-4E1E-B399-ED8CEF4DD2DA"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.QuickEditHook")> _
   Public Class QuickEditHook
    Public Function Process(session As Object) As Boolean
        Return New QuickEditHookImpl(session).Process()
    End Function
End Class
