Imports lorlaVel.Rms.Implementation
Imports LorlaVel.POSConnector.Core

Public Class HookRoot
    Private Shared ReadOnly AppVersion As String = "POS Connector for RMS v" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

    Private Shared _loyaltyClient As ILoyaltyClient
    ''' <summary>
    ''' The client is created on first read. ConnectorSettings.Initialize gets the version text
    ''' before Current is read, and every hook then shares the one client.
    ''' </summary>
    Public Shared ReadOnly Property LoyaltyClient As ILoyaltyClient
        Get
            If _loyaltyClient Is Nothing Then
                POSConnector.Core.ConnectorSettings.Initialize(AppVersion)
                _loyaltyClient = New POSConnector.Core.LoyaltyClient(POSConnector.Core.ConnectorSettings.Current)
            End If
            Return _loyaltyClient
        End Get
    End Property
End Class
