' Runs when a receipt prints. It saves loyalty and return references onto the stored sales
' transaction and its lines. If loyalty is active it then commits the cart and writes points,
' currency and a receipt message into session variables for the receipt to show. Process wraps the
' whole flow: ExecuteHook times and logs Execute, then transaction info is reinitialized, the
' coupon session variable is cleared and a log upload is started. The tax-rounding, tax-detail and
' shipping-charge helpers work on order-processing lines and the database on their own, apart from
' that flow.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Windows.Forms
Imports lorlaVel.Connectors.LoyaltyEngine
Imports lorlaVel.Utilities
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.HookProcessing
Imports LorlaVel.POSConnector.RMS.RMSWrappers
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Logging
Imports LorlaVel.VSFramework.Mapper

Partial Public Class PrintReceiptHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Overloads Function Process() As Boolean
        Try
            ExecuteHook()

            InitializeTransInfo(True)

            ' If DeviceSettings is Nothing, the lifted comparison yields Nothing, which If treats
            ' as False, so the clear is skipped instead of throwing.
            If (LoyaltyClient.DeviceSettings?.CouponCodeSessionVariable <> 0) Then
                Session.SetVariable(LoyaltyClient.DeviceSettings.CouponCodeSessionVariable, Nothing)
            End If

            ' The upload task is started and not awaited, so any failure inside it is not caught
            ' by the surrounding Catch.
            If LoyaltyClient.EnabledAndOnline Then Task.Factory.StartNew(Sub() Logger.SubmitLogsAsync(LoyaltyClient.ServiceUrls.LoggingApiUrl, LoyaltyClient.AccessKey))
        Catch
        End Try

        ' Returns True whether or not anything above failed, since the empty Catch swallows every
        ' exception.
        Return True
    End Function

    Private Sub ExecuteHook()
        Try
            Dim startTime = DateTime.Now

            Execute()

            Logger.LogTrace("Total PrintHookTime - " & DateTime.Now.Subtract(startTime).ToString)
        Catch ex As Exception
            Logger.LogErrorEx(ex, NameOf(PrintReceiptHookImpl) & "." & NameOf(Process))
        End Try
    End Sub

    Private Sub Execute()
        ' Set before any early return, so it stays set even when the hook exits without
        ' committing.
        CompletingTransaction = True

        If RMSHelpers.CheckForInvalidDbVersion() Then Return

        If Session.Transaction.TransactionType <> POSTransaction.TransactionTypes.Order AndAlso
           Session.Transaction.TransactionType <> POSTransaction.TransactionTypes.SalesTransaction Then Return

        Dim transInfo = GetTransInfo()

        ' Runs before the loyalty checks below, so references are saved even when loyalty is
        ' bypassed or offline.
        SaveInternalValues(transInfo)

        If LoyaltyClient.BypassCurrentTransaction OrElse Not LoyaltyClient.EnabledAndOnline Then Return

        ' A customer on the POS transaction with no matching loyalty customer loaded stops the
        ' commit; a transaction with no customer (Id 0) goes on.
        If Session.Transaction.Customer.Id <> 0 AndAlso LoyaltyClient.CurrentCustomer Is Nothing Then Return

        If Session.Transaction.TransactionNumber = 0 Then Return

        ' Blocks the hook until the commit finishes. CommitCartAsync returns Nothing only when
        ' bypassed, and that case already returned above.
        Dim cartCommitmentTransaaction = AsyncHelper.RunSync(Function() CommitCartAsync())

        ' Shows the balance after the sale as the sum of the three values, e.g. balance 100,
        ' accrued 20, redeemed 0 gives "120 " followed by the points label.
        If LoyaltyClient.DeviceSettings.PointsSessionVariable <> 0 Then Session.SetVariable(
            LoyaltyClient.DeviceSettings.PointsSessionVariable,
            (CurrentCustomerPoints(transInfo) + cartCommitmentTransaaction.LoyaltyPointsAccrued + cartCommitmentTransaaction.LoyaltyPointsRedeemed).ToString() & " " & LoyaltyClient.DeviceSettings.LoyaltyPointsLabel)
        ' "C" formats with the current culture's currency, e.g. 5.50 + 1.25 becomes "$6.75" under
        ' en-US, then the label is appended.
        If LoyaltyClient.DeviceSettings.CurrencySessionVariable <> 0 Then Session.SetVariable(
            LoyaltyClient.DeviceSettings.CurrencySessionVariable,
            (CurrentCustomerCurrency(transInfo) + cartCommitmentTransaaction.LoyaltyCurrencyAccrued).ToString("C") & " " & LoyaltyClient.DeviceSettings.LoyaltyCurrencyLabel)
        If (LoyaltyClient.DeviceSettings.ReceiptMessageSessionVariable <> 0) Then Session.SetVariable(
            LoyaltyClient.DeviceSettings.ReceiptMessageSessionVariable,
            BuildReceiptMessage(cartCommitmentTransaaction))
    End Sub

    ''' <summary>
    ''' Gives 0 when no loyalty customer is loaded, so a guest sale shows only what this commit
    ''' accrued.
    ''' </summary>
    Private Function CurrentCustomerPoints(ByVal transInfo As POSTransInfo) As Int32
        Return If(LoyaltyClient.CurrentCustomer Is Nothing, 0, LoyaltyClient.CurrentCustomer.CurrentLoyaltyPoints)
    End Function

    Private Function CurrentCustomerCurrency(ByVal transInfo As POSTransInfo) As Decimal
        Return If(LoyaltyClient.CurrentCustomer Is Nothing, 0, LoyaltyClient.CurrentCustomer.CurrentLoyaltyCurrency)
    End Function

    ''' <summary>
    ''' Stops when there is no transaction number or no stored transaction for it; the header is
    ''' saved before its lines are updated.
    ''' </summary>
    Private Sub SaveInternalValues(ByVal transInfo As POSTransInfo)
        If Session.Transaction.TransactionNumber = 0 Then Exit Sub

        Dim rmsTransEntity = EntityContext(Of RMSSalesTransaction).LoadByLocalId(Session.Transaction.TransactionNumber)

        If rmsTransEntity Is Nothing Then Exit Sub

        SetLoyaltyReferenceNumber(rmsTransEntity, transInfo)
        SetReturnUid(rmsTransEntity, transInfo)

        DBEntityMapper.GetMapper(Of RMSSalesTransaction)().SaveInternal(rmsTransEntity)

        SaveInternalLineValues(transInfo)
    End Sub

    Private Sub SetLoyaltyReferenceNumber(rmsTrans As RMSSalesTransaction, posTransInfo As POSTransInfo)
        ' Blank references leave any stored value unchanged rather than clearing it.
        If Not String.IsNullOrWhiteSpace(posTransInfo.LoyaltyReferenceNumber) Then
            rmsTrans.LorlaVelReferenceNumber = posTransInfo.LoyaltyReferenceNumber
        End If
    End Sub

    Private Sub SetReturnUid(rmsTrans As RMSSalesTransaction, posTransInfo As POSTransInfo)
        ' Only a sale linked to a return gets a ReturnUid; otherwise the stored value is left as
        ' is.
        If posTransInfo.TransReturn IsNot Nothing Then
            rmsTrans.ReturnUid = posTransInfo.TransReturn.Uid
        End If
    End Sub

    Private Sub SaveInternalLineValues(posTransInfo As POSTransInfo)
        ' Each POS entry is matched to its stored line by entry Id, and entries with no stored
        ' line are skipped.
        For Each entry As POSTransactionEntry In Session.Transaction.Entries
            Dim rmsLine = EntityContext(Of RMSSalesTransactionLine).LoadByLocalId(entry.Id)

            If rmsLine Is Nothing Then Continue For

            rmsLine.LineNumber = entry.Key
            ' Always assigned, so a line without a matching returned line ends up with Nothing.
            rmsLine.ReturnUid = GetReturnUidForLine(posTransInfo, entry)

            EntityContext(Of RMSSalesTransactionLine).SaveInternal(rmsLine)
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no return, or when no returned line has the same key as this
    ''' entry.
    ''' </summary>
    Private Function GetReturnUidForLine(posTransInfo As POSTransInfo, entry As POSTransactionEntry) As Guid?
        If posTransInfo.TransReturn Is Nothing Then Return Nothing

        Dim line = FindTransactionLineByKey(posTransInfo.TransReturn.TransactionLines, entry.Key)

        Return line?.Uid
    End Function

    Private Function BuildReceiptMessage(ByVal cartCommitmentTransaction As CartCommitment) As String
        Dim stringBuilder = New StringBuilder()

        For Each line As String In cartCommitmentTransaction.ReceiptMessage
            stringBuilder.AppendLine(line)
        Next

        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' The account check applies only when both the session transaction and its customer exist.
    ''' Otherwise only the line/entry count check can fail.
    ''' </summary>
    Private Function ValidateTransactionAgainstSessionData(currentTransaction As OrderProcessing.Transaction)
        'If the transaction has a customerId whose account differs from the customer on the session,
        'or if we've transactionLines, but no entries, something went wrong.  
        If currentTransaction.CustomerId <> 0 AndAlso Session.Transaction IsNot Nothing AndAlso
            Session.Transaction?.Customer IsNot Nothing AndAlso
            currentTransaction.AccountNumber <> Session.Transaction?.Customer?.AccountNumber Then
            Return False
        End If

        If currentTransaction.TransactionLines.Count > 0 AndAlso Not Session.Transaction.Entries.Count > 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The whole rounding difference goes onto the line with the largest absolute tax and onto that
    ''' line's largest detail, so line and detail totals move together. E.g. taxes 1.00, -3.00, 2.00
    ''' with a difference of 0.01 turn -3.00 into -2.99.
    ''' </summary>
    Private Sub AdjustTaxLinesForRounding(lines As List(Of OrderProcessing.TransactionLine), taxDifference As Decimal)
        Dim greatestTaxLine = FindGreatestTaxLine(lines)

        If greatestTaxLine Is Nothing Then
            Return
        End If

        greatestTaxLine.Tax += taxDifference

        Dim greatestTaxDetail = FindGreatestTaxDetail(greatestTaxLine.TaxDetails)

        If greatestTaxDetail IsNot Nothing Then
            greatestTaxDetail.Tax += taxDifference
        End If
    End Sub

    Private Function FindGreatestTaxLine(lines As List(Of OrderProcessing.TransactionLine)) As OrderProcessing.TransactionLine
        If lines Is Nothing OrElse lines.Count = 0 Then
            Return Nothing
        End If

        Dim greatestTaxLine As OrderProcessing.TransactionLine = lines(0)

        For i = 1 To lines.Count - 1
            ' Strict > keeps the earliest line when several share the largest absolute tax.
            If Math.Abs(lines(i).Tax) > Math.Abs(greatestTaxLine.Tax) Then
                greatestTaxLine = lines(i)
            End If
        Next

        Return greatestTaxLine
    End Function

    Private Function FindGreatestTaxDetail(details As IEnumerable(Of OrderProcessing.TaxDetail)) As OrderProcessing.TaxDetail
        If details Is Nothing Then
            Return Nothing
        End If

        ' OrderByDescending is stable, so ties go to the first detail, and an empty sequence
        ' yields Nothing.
        Return details.OrderByDescending(Function(d) Math.Abs(d.Tax)).FirstOrDefault
    End Function

    Private Function ComputeRMSShippingCharges(transactionId As Integer) As Decimal
        Using dataAccess = Base.Data.DataConnector.Current.DataAccessFactory.Create()
            Logger.LogTrace("PrintReceiptHook.SubmitRMSTransaction - Searching for shipping charges")

            ' SUM over no rows returns NULL, which arrives as DBNull and is reported as 0 below.
            Dim shippingCharges = dataAccess.ExecuteScalar("SELECT SUM([Charge]) FROM [Shipping] WHERE TransactionNumber = @TransactionNumber",
                                                           New SqlParameter("@TransactionNumber", SqlDbType.Int) With {.Value = transactionId})

            If shippingCharges IsNot Nothing AndAlso
               Not Convert.IsDBNull(shippingCharges) Then

                Logger.LogTrace($"PrintReceiptHook.SubmitRMSTransaction - Found {shippingCharges} in shipping charges")

                Return Convert.ToDecimal(shippingCharges)
            End If

            Logger.LogTrace("PrintReceiptHook.SubmitRMSTransaction - No shipping charges found")

            Return 0
        End Using
    End Function

    Private Function CancelOrderForVoidTransaction(rmsTrans As RMSSalesTransaction) As Boolean
        ' RecallId points to the recalled transaction. Only one with a nonzero OrderId counts as
        ' an order; anything else gives False.
        Dim orderRMSTrans = EntityContext(Of RMSSalesTransaction).LoadByLocalId(rmsTrans.RecallId)
        If orderRMSTrans Is Nothing OrElse orderRMSTrans.OrderId = 0 Then
            Return False
        End If

        Try
            ' Shows a blocking information box and then returns True; an error while showing it is
            ' logged and still returns True.
            MessageBox.Show("Cannot cancel orders - not currently doing order processing.",
                           "lorlaVel POS Customer Loyalty",
                           MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Logger.LogErrorEx(ex, "PrintReceiptHook.ProcessVoidTransaction")
        End Try

        Return True
    End Function

    Private Function CreateUnknownTaxDetail(ByVal tax As Decimal, ByVal taxRate As Decimal) As OrderProcessing.TaxDetail
        Return CreateTaxDetail("UNKNOWN", tax, taxRate)
    End Function

    Private Function CreateVarianceTaxDetail(ByVal tax As Decimal, ByVal taxRate As Decimal) As OrderProcessing.TaxDetail
        Return CreateTaxDetail("VARIANCE", tax, taxRate)
    End Function

    Private Function CreateTaxDetail(ByVal taxCode As String, ByVal tax As Decimal, ByVal taxRate As Decimal) As OrderProcessing.TaxDetail
        ' Tax is rounded to two places away from zero (0.125 becomes 0.13), while the rate is kept
        ' as given.
        Return New OrderProcessing.TaxDetail() With {.TaxCode = taxCode, .Tax = Math.Round(tax, 2, MidpointRounding.AwayFromZero), .TaxRate = taxRate}
    End Function

    Private Function CalculateTaxRate(ByVal taxableAmount As Decimal, ByVal tax As Decimal) As Decimal
        If taxableAmount = 0 Then Return 0

        ' Gives the rate as a percentage to four places through Double, e.g. tax 0.825 on 10 gives
        ' 8.25. The zero check above avoids dividing by zero.
        Return CDec(Math.Round(CDbl(tax / taxableAmount) * 100, 4, MidpointRounding.AwayFromZero))
    End Function

    Private Function CalculateTaxFromDetails(ByVal taxDetails As IEnumerable(Of OrderProcessing.TaxDetail)) As Decimal

        Dim taxDetailsSum As Decimal = 0D

        ' Expects a non-null sequence; an empty one gives 0.
        For Each detail As OrderProcessing.TaxDetail In taxDetails
            taxDetailsSum += detail.Tax
        Next

        Return taxDetailsSum
    End Function

    Private Async Function CommitCartAsync() As Task(Of CartCommitment)
        ' Returns Nothing without calling the service when the transaction is bypassed.
        If LoyaltyClient.BypassCurrentTransaction Then Return Nothing

        Dim commitCartCommand = BuildCartCommitment()

        Return Await LoyaltyClient.LoyaltyService.CartResource.CommitAsync(commitCartCommand)
    End Function
End Class
