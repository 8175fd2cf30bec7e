Imports System.Runtime.InteropServices
Imports lorlaVel.Rms.Implementation

#Region " RMS POSConnector Methods "

<ComVisible(False)> Public Class CompositionRoot

    Public Shared LoyaltyClient As POSConnector.Core.ILoyaltyClient

    ''' <summary>
    ''' Builds the shared client from ConnectorSettings.Current. LoyaltyClient stays Nothing
    ''' until this runs.
    ''' </summary>
    Public Shared Sub Inititalize()
        LoyaltyClient = New POSConnector.Core.LoyaltyClient(POSConnector.Core.ConnectorSettings.Current)
    End Sub
End Class

#End Region
