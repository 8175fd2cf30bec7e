Imports lorlaVel.Rms.Implementation
Imports LorlaVel.POSConnector.Core

Public Class HookRoot
    Private Shared _loyaltyClient As ILoyaltyClient
    ''' <summary>
    ''' Read on first use: every hook shares the one client of the process (CompositeRoot.Client),
    ''' which initializes the connector settings when nothing has yet.
    ''' </summary>
    Public Shared ReadOnly Property LoyaltyClient As ILoyaltyClient
        Get
            If _loyaltyClient Is Nothing Then
                _loyaltyClient = POSConnector.RMS.CompositeRoot.Client
            End If
            Return _loyaltyClient
        End Get
    End Property
End Class
