' Shows the loyalty engine's result for one cart (applied prices, discounts, redeemed coupons and
' loyalty points or currency) and decides whether the sale may go on. The caller must set
' CalculatedCart before showing the form, because Load reads it at once. Load fills the text boxes
' through ShowDiscountsAsync, then enables OK only when no order-level discount sits beside a gift
' card line. Applying coupons ends the dialog with Retry so the caller can recalculate. In
' automated mode the form may close itself with OK during Load.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Dialogs
Imports lorlaVel.Connectors.LoyaltyEngine
Imports Lorlavel.LoyaltyEngine
Imports System.Threading.Tasks
Imports LorlaVel.Utilities

Public Class DiscountsForm

    ''' <summary>
    ''' Supplies the settings read here (gift card lookup codes, loyalty labels) and is handed on to
    ''' the coupon and preview dialogs.
    ''' </summary>
    Private ReadOnly _client As ILoyaltyClient

    Public Sub New(client As ILoyaltyClient)

        Guard.NotNull(client, "client", Nothing)
        _client = client


        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Every display and check reads this cart, so it must be set before Load runs. The property is
    ''' write-only, so the form keeps the cart without exposing it.
    ''' </summary>
    Private _calculatedCart As CalculatedCart = Nothing
    Public WriteOnly Property CalculatedCart() As CalculatedCart
        Set(value As CalculatedCart)
            _calculatedCart = value

        End Set
    End Property

    Public Property CustomerExists As Boolean = False


    ''' <summary>
    ''' When True, ShowDiscountsAsync can close the dialog with OK without user input.
    ''' </summary>
    Public WriteOnly Property AutomatedProcessing As Boolean
        Set(value As Boolean)
            _AutomatedProcessing = value
        End Set
    End Property

    Private _AutomatedProcessing As Boolean = False

    Public Property IsManager As Boolean = False

    Private _coupons As List(Of Coupon)

    Private Sub bOk_Click(sender As Object, e As EventArgs) Handles btnOK.Click
    End Sub


    ''' <summary>
    ''' Returns True when tendering may continue. Otherwise it shows a modal error owned by this
    ''' form and returns False, which Load uses to disable OK.
    ''' </summary>
    Private Function CheckForOrderDiscountsWithGiftCards() As Boolean
        'allow discounts as long as the entire cart does not contain any activate/inc gift card products

        If Not HasOrderDiscountWithGiftCards() Then
            Return True
        Else
            MessageBox.Show(Me, "Order level discounts are not supported when activating or incrementing gift cards.  Please exclude all order level discounts or remove the gift card sales from the transaction before tendering.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

    End Function

    ''' <summary>
    ''' An order-level discount together with a gift card line. A single gift card line anywhere
    ''' in the cart is enough.
    ''' </summary>
    Private Function HasOrderDiscountWithGiftCards() As Boolean
        Return _calculatedCart.Cart.Discount <> 0 AndAlso _calculatedCart.Cart.Lines.Any(Function(line) IsGiftCardProduct(line.ProductCode))
    End Function

    ''' <summary>
    ''' Matches by prefix, ignoring case under the invariant culture. For example, if the activate
    ''' code were "GCA", then a product code of "gca-25" would count as a gift card.
    ''' </summary>
    Private Function IsGiftCardProduct(lookupCode As String)
        Return lookupCode.StartsWith(_client.Settings.GiftCardActivateLookupCode, StringComparison.InvariantCultureIgnoreCase) OrElse lookupCode.StartsWith(_client.Settings.GiftCardIncrementLookupCode, StringComparison.InvariantCultureIgnoreCase)
    End Function

    Private Sub btnApplyCoupon_Click(sender As Object, e As EventArgs) Handles btnApplyCoupon.Click
        ' The Using block disposes the child dialog after it closes.
        Using applyCouponsForm As New ApplyCoupons(_client)
            applyCouponsForm.IsManager = IsManager

            applyCouponsForm.ShowDialog(Me)

            ' Retry tells the caller that coupons changed. The cart shown here was calculated
            ' before that change, so the caller has to recalculate rather than accept it.
            If applyCouponsForm.Changed Then
                Me.DialogResult = Windows.Forms.DialogResult.Retry
                Me.Close()
            End If

        End Using

    End Sub

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        Using Form As New OrderPreviewForm(_client)
            ' The preview gets the same cart instance that this form shows.
            Form.CalculatedCart = _calculatedCart
            Form.ShowDialog(Me)
        End Using
    End Sub

    Private Async Sub DiscountSummaryForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The summary runs first. If the automated branch has already closed the form, that branch
        ' required no gift card conflict, so the check below returns True and shows no message.
        Await ShowDiscountsAsync()
        If CheckForOrderDiscountsWithGiftCards() Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If

    End Sub
    Private Async Function ShowDiscountsAsync() As Task
        ' One builder per text box, so each section can get its own placeholder when it is empty.
        Dim currentPriceBuilder As New Text.StringBuilder()
        Dim currentDiscBuilder As New Text.StringBuilder()
        Dim currentLoyaltyBuilder As New Text.StringBuilder()
        Dim currentCouponBuilder As New Text.StringBuilder()

        For Each item As CartPrice In _calculatedCart.LoyaltySummary.AppliedPrices
            currentPriceBuilder.AppendFormat("Applied Price: {0} ({1})", item.Name, item.Code)
            currentPriceBuilder.AppendLine()


        Next

        For Each item As CartDiscount In _calculatedCart.LoyaltySummary.AppliedDiscounts
            currentDiscBuilder.AppendFormat("Applied Discount: {0} ({1})", item.Name, item.Code)
            currentDiscBuilder.AppendLine()

        Next

        For Each item As CartCoupon In _calculatedCart.LoyaltySummary.AppliedCoupons
            ' Only redeemed coupons are listed here, even though they all count toward the
            ' automated close below.
            If item.Redeemed Then
                currentCouponBuilder.AppendFormat("Applied Coupon: {0}", item.DisplayName)
                currentCouponBuilder.AppendLine()
            End If
        Next

        If _client IsNot Nothing Then

            ' Zero amounts are skipped, but any non-zero value is shown, including a negative one.
            If _calculatedCart.LoyaltySummary.LoyaltyPointsAccrued <> 0 Then
                currentLoyaltyBuilder.AppendFormat("Will accrue {0} {1}", _calculatedCart.LoyaltySummary.LoyaltyPointsAccrued, _client.Settings.LoyaltyPointsLabel)
                currentLoyaltyBuilder.AppendLine()
            End If

            If _calculatedCart.LoyaltySummary.LoyaltyPointsUsed <> 0 Then
                currentLoyaltyBuilder.AppendFormat("Will use {0} {1}", _calculatedCart.LoyaltySummary.LoyaltyPointsUsed, _client.Settings.LoyaltyPointsLabel)
                currentLoyaltyBuilder.AppendLine()
            End If

            ' Only loyalty currency accrual is reported; currency use is not shown.
            If _calculatedCart.LoyaltySummary.LoyaltyCurrencyAccrued <> 0 Then
                currentLoyaltyBuilder.AppendFormat("Will accrue {0} {1}", _calculatedCart.LoyaltySummary.LoyaltyCurrencyAccrued, _client.Settings.LoyaltyCurrencyLabel)
                currentLoyaltyBuilder.AppendLine()
            End If

        End If

        ' Unattended runs with no coupons close with OK at once, unless an order discount meets a
        ' gift card sale. This count includes coupons that were not redeemed, so any coupon at all
        ' keeps the dialog open.
        If _AutomatedProcessing AndAlso _calculatedCart.LoyaltySummary.AppliedCoupons.Count = 0 AndAlso Not HasOrderDiscountWithGiftCards() Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        Else

            ' Empty sections get a placeholder line, so no text box is left blank.
            If currentCouponBuilder.Length = 0 Then currentCouponBuilder.AppendLine("No coupons have been applied")
            If currentDiscBuilder.Length = 0 Then currentDiscBuilder.AppendLine("No discounts are available.")
            If currentPriceBuilder.Length = 0 Then currentPriceBuilder.AppendLine("No sale prices are available.")
            If currentLoyaltyBuilder.Length = 0 Then currentLoyaltyBuilder.AppendLine("No loyalty accrual or usage.")


            tbPricing.Text = currentPriceBuilder.ToString()
            tbDiscount.Text = currentDiscBuilder.ToString()
            tbLoyalty.Text = currentLoyaltyBuilder.ToString()
            tbAppliedCoupons.Text = currentCouponBuilder.ToString()
        End If

    End Function
End Class
