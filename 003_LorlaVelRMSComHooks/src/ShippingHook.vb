Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("7E6E7928-F609-4C85-88C5-4741FB59680E"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.ShippingHook")> _
   Public Class ShippingHook
    ''' <summary>
    ''' Each call builds a new ShippingHookImpl from the session and returns the Boolean its Process
    ''' gives.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New ShippingHookImpl(session).Process()
    End Function
End Class
