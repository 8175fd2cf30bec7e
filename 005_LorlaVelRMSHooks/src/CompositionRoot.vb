Imports System.Runtime.InteropServices
Imports lorlaVel.Rms.Implementation

#Region " RMS POSConnector Methods "

<ComVisible(False)> Public Class CompositionRoot

    Public Shared LoyaltyClient As POSConnector.Core.ILoyaltyClient

    ''' <summary>
    ''' Takes the client of the process (CompositeRoot.Client). LoyaltyClient stays Nothing
    ''' until this runs.
    ''' </summary>
    Public Shared Sub Inititalize()
        LoyaltyClient = POSConnector.RMS.CompositeRoot.Client
    End Sub
End Class

#End Region
