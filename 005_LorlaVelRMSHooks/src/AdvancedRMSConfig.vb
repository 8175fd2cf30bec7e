''' <summary>
''' Sets hover help on load for two check boxes, one allowing more than one gift card per RMS sale
''' and one giving managers and administrators the full gift card UI outside a transaction. The two
''' Boolean properties keep no state of their own: each reads or writes its check box's Checked
''' value, so the settings live only in the controls.
''' </summary>
Public Class AdvancedRMSConfig

    Private Sub AdvancedRMSConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ttAdvancedConfig.SetToolTip(cbMultipleGiftCards, "This box controls the sale of GARLAVEX gift cards.  If this box is not checked, only one gift card can be loaded in each RMS transaction.  Checking this box allows multiple cards to be sold in one RMS sales transaction.")
        ttAdvancedConfig.SetToolTip(cbManagerGiftCardUI, "If checked, RMS managers and administrators have access to the full GARLAVEX Gift Card UI, allowing them to activate and redeem Gift Cards outside of an RMS transaction.")

    End Sub

    Public Property EnableMultipleGiftCards() As Boolean
        Get
            Return cbMultipleGiftCards.Checked
        End Get
        Set(ByVal value As Boolean)
            cbMultipleGiftCards.Checked = value
        End Set
    End Property

    Public Property EnableManagerUI() As Boolean
        Get
            Return cbManagerGiftCardUI.Checked
        End Get
        Set(ByVal value As Boolean)
            cbManagerGiftCardUI.Checked = value
        End Set
    End Property
End Class
