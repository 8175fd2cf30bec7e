Imports lorlaVel.Rms.Implementation
Imports LorlaVel.POSConnector.Core

Public Class HookRoot
    Private Shared ReadOnly AppVersion As String = "POS Connector for RMS v" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

    Private Shared _loyaltyClient As ILoyaltyClient
    ''' <summary>
    ''' Read on first use. ConnectorSettings.Initialize gets the version text first, and every
    ''' hook then shares the one client of the process (CompositeRoot.Client).
    ''' </summary>
    Public Shared ReadOnly Property LoyaltyClient As ILoyaltyClient
        Get
            If _loyaltyClient Is Nothing Then
                POSConnector.Core.ConnectorSettings.Initialize(AppVersion)
                _loyaltyClient = POSConnector.RMS.CompositeRoot.Client
            End If
            Return _loyaltyClient
        End Get
    End Property
End Class
