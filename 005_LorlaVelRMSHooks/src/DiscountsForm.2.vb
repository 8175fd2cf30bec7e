' Shows the result of a loyalty cart calculation in four text boxes covering prices, discounts,
' coupons and loyalty amounts. Show stores the hook implementation and hands off to ShowDiscounts.
' LoadDiscountsAsync awaits ShowDiscountsAsync and then sets the OK button from
' CheckForOrderDiscountsWithGiftCards. ShowDiscountsAsync may preset an OK result before
' DisplayDataAsync builds the text. These methods read _calculatedCart, _client and
' _automatedProcessing, which must be set before they run.
Imports System.Text
Imports lorlaVel.Objects
Imports LorlaVel.POSConnector
Imports lorlaVel.Rms.POSConnector
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.RMS

Public Partial Class DiscountsForm
    Inherits System.Windows.Forms.Form

    Private _defaultOptionsImpl As DefaultOptionsHookImpl
    Private _cardImplementations As ESales.GiftCardImplementation.GiftCardImplementationCollection

    ''' <summary>
    ''' Call ShowDiscounts
	''' </summary>
	''' <returns></returns>
	Public Function Show(ByVal transInfo As POSTransInfo) As Boolean
		' DirectCast throws InvalidCastException if Impl is not a DefaultOptionsHookImpl.
		_defaultOptionsImpl = DirectCast(Impl, DefaultOptionsHookImpl)

		Return ShowDiscounts()
	End Function

	''' <summary>
	''' Shows the discounts and enables OK only when the order discounts allow the gift cards.
	''' </summary>
	Private Async Function LoadDiscountsAsync() As Task
		Await ShowDiscountsAsync()

		If CheckForOrderDiscountsWithGiftCards() Then
			btnOK.Enabled = True
		Else
			btnOK.Enabled = False
		End If
	End Function

	''' <summary>
	''' Displays the discounts that are avaliable for the current cart/customer.
	''' </summary>
	''' <returns></returns>
	Private Async Function ShowDiscountsAsync() As Task
		If _calculatedCart.LoyaltySummary.AppliedPromotions.Count > 0 Then

			If Session.OperatorAutomatesCouponDisplay Then
				' Setting DialogResult does not end this method; DisplayDataAsync still runs
				' afterward.
				DialogResult = DialogResult.OK
			End If

		End If

		Await DisplayDataAsync()

    End Function

	''' <summary>
	''' Retrieves the various appropriate data, and displays the detailed descriptions in this screen.
	''' </summary>
	''' <remarks></remarks>
	Private Async Function DisplayDataAsync() As Task
        Dim pricingData As New StringBuilder
		Dim loyaltyData As New StringBuilder
		Dim discountData As New StringBuilder
		Dim couponData As New StringBuilder

		' Each applied price adds a line such as "Applied Price: Summer (S1)" for Name Summer and
		' Code S1.
		For Each item As lorlaVel.Connectors.LoyaltyEngine.LoyaltyDescription In _calculatedCart.LoyaltySummary.AppliedPrices
			pricingData.AppendFormat("Applied Price: {0} ({1})", item.Name, item.Code)
			pricingData.AppendLine()
		Next

		For Each item AS lorlaVel.Connectors.LoyaltyEngine.LoyaltyDescription In _calculatedCart.LoyaltySummary.AppliedDiscounts
			discountData.AppendFormat("Applied Discount: {0} ({1})", item.Name, item.Code)
			discountData.AppendLine()
		Next

		For Each item AS lorlaVel.Connectors.LoyaltyEngine.Promotion In _calculatedCart.LoyaltySummary.AppliedCoupons
			' Unredeemed coupons are skipped, so they never appear in the coupon box.
			If item.Redeemed = False Then
				Continue For
			End If

			couponData.AppendFormat("Applied Coupon: {0}", item.DisplayName)
			couponData.AppendLine()
		Next

		' With no legacy client, no loyalty lines are written and the box shows the fallback text.
		Dim legacyClient = Await _client.GetLegacyClientAsync()
        If legacyClient IsNot Nothing Then
            ' Zero amounts are left out. The unit text comes from the legacy client's labels; 150
            ' points with label L gives "Will accrue 150 L".
            If _calculatedCart.LoyaltySummary.LoyaltyPointsAccrued <> 0 Then
                loyaltyData.AppendFormat("Will accrue {0} {1}", _calculatedCart.LoyaltySummary.LoyaltyPointsAccrued, legacyClient.CustomerLabels.LoyaltyPoints)
				loyaltyData.AppendLine()
			End If

			If _calculatedCart.LoyaltySummary.LoyaltyPointsUsed <> 0 Then
                loyaltyData.AppendFormat("Will use {0} {1}", _calculatedCart.LoyaltySummary.LoyaltyPointsUsed, legacyClient.CustomerLabels.LoyaltyPoints)
				loyaltyData.AppendLine()
			End If

			If _calculatedCart.LoyaltySummary.LoyaltyCurrencyAccrued <> 0 Then
                loyaltyData.AppendFormat("Will accrue {0} {1}", _calculatedCart.LoyaltySummary.LoyaltyCurrencyAccrued, legacyClient.CustomerLabels.LoyaltyDollars)
				loyaltyData.AppendLine()
			End If
		End If

		' Count includes unredeemed coupons. A cart that holds only unredeemed coupons therefore
		' does not auto-close, and it shows "No coupons have been applied" instead. When the form
		' does close here, the text boxes are never filled.
		If _automatedProcessing AndAlso _calculatedCart.LoyaltySummary.AppliedCoupons.Count = 0 Then
			DialogResult = DialogResult.OK
			Close()
			Return
		End If

		' Placeholder text fills each section left empty by the loops above.
		If couponData.Length = 0 Then couponData.AppendLine("No coupons have been applied")
		If discountData.Length = 0 Then discountData.AppendLine("No discounts are available.")
		If pricingData.Length = 0 Then pricingData.AppendLine("No sale prices are available.")
		If loyaltyData.Length = 0 Then loyaltyData.AppendLine("No loyalty accrual or usage.")

		tbPricing.Text = pricingData.ToString()
		tbDiscount.Text = discountData.ToString()
		tbLoyalty.Text = loyaltyData.ToString()
		tbAppliedCoupons.Text = couponData.ToString()
	End Function


End Class
