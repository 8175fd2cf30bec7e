Imports System.Reflection
Imports System.Runtime.InteropServices

<Guid("30553BFA-5158-4FDA-BDD4-E5901E8204F3"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.GiftCardTenderHook")> _
   Public Class GiftCardTenderHook
    ''' <summary>
    ''' Forwards to the connector's GiftCardTenderHook, built fresh with the session on each call.
    ''' The name must match exactly, since ignoreCase is False.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Dim args As Object() = New Object() {session}
        Return RMSHookAssembly.GetConnectorAssembly().CreateInstance("LorlaVel.POSConnector.RMS.HookProcessing.GiftCardTenderHook", False, BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing).Process
    End Function
End Class
