' Sets the loyalty dollar and point captions from the legacy client's customer labels. When the
' legacy client lookup returns Nothing, it falls back to the fixed captions "Dollars" and
' "Points".
Imports LorlaVel.VSFramework.OrderProcessing
Partial Public Class LoyaltyReturnForm
	Inherits System.Windows.Forms.Form

	Private Async Function GetLabels() As Task
		Dim legacyClient = Await _client.GetLegacyClientAsync()
        If legacyClient Is Nothing Then
            loyaltyDollarLabel.Text = "Dollars"
            loyaltyPointsLabel.Text = "Points"
        Else
            loyaltyDollarLabel.Text = legacyClient.CustomerLabels.LoyaltyDollars
            loyaltyPointsLabel.Text = legacyClient.CustomerLabels.LoyaltyPoints
        End If

    End Function
End Class
