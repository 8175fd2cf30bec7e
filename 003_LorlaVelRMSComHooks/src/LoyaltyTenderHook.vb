Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("F8AAEDFD-176D-45D6-A09A-DF1D958271C2"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.LoyaltyTenderHook")> _
   Public Class LoyaltyTenderHook
    ''' <summary>
    ''' The connector assembly is requested by name each call and a new LoyaltyTenderHook is made
    ''' from the session; its late-bound Process result is returned.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.LoyaltyTenderHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
