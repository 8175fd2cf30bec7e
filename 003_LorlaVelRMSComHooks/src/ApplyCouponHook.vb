Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' COM callers create this class by its ProgId or Guid, so changing either breaks any registration
''' or POS button that names it.
''' </summary>
<Guid("1A662566-056A-4652-8DBF-C1416A261E3C"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.ApplyCouponHook")> _
   Public Class ApplyCouponHook
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        ' Each call builds a new connector ApplyCouponHook, passing the session to its
        ' one-argument constructor, and returns that object's Process result, called late-bound.
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.ApplyCouponHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
