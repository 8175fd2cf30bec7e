Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("F7425CD6-AC51-4AFD-9B76-A640B040B166"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.GiftCardBalanceHook")> _
   Public Class GiftCardBalanceHook
    ''' <summary>
    ''' A one-element argument array picks the connector's session constructor. GiftCardBalanceHook
    ''' is created per call, and the result of its Process is passed back to COM.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.GiftCardBalanceHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
