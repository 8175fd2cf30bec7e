Imports LorlaVel.POSConnector.Core

Public Class HookRoot
    ''' <summary>
    ''' Created once per AppDomain; ConnectorSettings.Current is read only at first use.
    ''' </summary>
    Public Shared ReadOnly LoyaltyClient As ILoyaltyClient = New LoyaltyClient(ConnectorSettings.Current)
End Class
