' Checks and completes loyalty, shipping, gift card and loyalty-tender handling when a transaction
' is tendered. Process blocks on ProcessAsync, which checks the loyalty client state, hides the
' internal tenders, counts the cart's addressed shipments, rejects shipping cases it cannot
' handle, validates multi-store returns and resolves the loyalty customer. It then calls
' ExecuteHookAsync, which runs customer and transaction validation, loyalty calculation, gift card
' prompts, the tender dialogs and cart approval, in that order. Each step stops the sequence with
' False at its first failure, usually after showing a warning. The steps share state through
' LoyaltyClient (current customer, cart, device settings) and the per-transaction info from
' GetTransInfo or POSTransInfo.Current, where gift card and loyalty tender transactions are
' collected.
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports lorlaVel.Connectors.LoyaltyEngine
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.HookProcessing
Imports LorlaVel.POSConnector.RMS.RMSWrappers
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Logging
Imports LorlaVel.VSFramework.Mapper
Imports LorlaVel.VSFramework.OrderProcessing
Imports lorlaVel.Utilities


Partial Public Class TenderHookImpl
    Inherits LoyaltyEngineHook

    ''' <summary>
    ''' Hands the client from CompositeRoot and the given session to the LoyaltyEngineHook
    ''' constructor.
    ''' </summary>
    Public Sub New(session As Object)
        MyBase.New(CompositeRoot.Client, session)
    End Sub

    ''' <summary>
    ''' Blocks on ProcessAsync through AsyncHelper.RunSync so a synchronous caller gets its Boolean
    ''' result.
    ''' </summary>
    Public Function Process() As Boolean
        Return AsyncHelper.RunSync(Function() ProcessAsync())
    End Function

    ''' <summary>
    ''' Passes when the device does not require a customer, when a loyalty customer is selected, or
    ''' when CheckForOfflineTag accepts the transaction. Only a required but missing customer with
    ''' no offline tag fails. ProcessAsync calls it for bypassed transactions, and
    ''' ValidateCustomerAsync calls it as well.
    ''' </summary>
    Private Function CheckRequiredCustomer() As Boolean
        If Not LoyaltyClient.DeviceSettings.RequireCustomerOnTransaction Then
            Return True
        Else
            If LoyaltyClient.CurrentCustomer IsNot Nothing Then
                Return True
            Else
                If CheckForOfflineTag() Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' True only when the client is not EnabledAndOnline or the transaction is bypassed, and the
    ''' transaction info also holds a non-blank loyalty reference number. For example, online and
    ''' not bypassed gives False whatever the reference number is.
    ''' </summary>
    Private Function CheckForOfflineTag() As Boolean
        Return (Not LoyaltyClient.EnabledAndOnline OrElse LoyaltyClient.BypassCurrentTransaction) AndAlso Not String.IsNullOrWhiteSpace(GetTransInfo.LoyaltyReferenceNumber)
    End Function

    ''' <summary>
    ''' Returns the DisableAutoCalc setting typed as Object, and ProcessLoyaltyCalcAsync tests it
    ''' directly in an If.
    ''' </summary>
    Private Function DisableAutoLoyaltyCalc() As Object
        Return LoyaltyClient.DeviceSettings.DisableAutoCalc
    End Function

    ''' <summary>
    ''' validShipments is the count of addressed cart shipments from ProcessAsync. Each failing
    ''' check shows a warning and returns False, so the first failure decides the result.
    ''' </summary>
    Private Function ValidateTransaction(validShipments As Integer) As Boolean
        ' A customer id of 0 means the transaction has no customer. The loyalty customer, shipping
        ' address and shipping price are dropped so they do not stay on this sale, and validation
        ' passes.
        If Session.Transaction.Customer.Id = 0 Then
            LoyaltyClient.ClearCustomer()
            GetTransInfo.ShippingAddress = Nothing
            GetTransInfo.ShippingPrice = Nothing
        Else
            ' With a transaction customer but no loyalty customer there is nothing to match, so
            ' the remaining checks are skipped.
            If LoyaltyClient.CurrentCustomer Is Nothing Then Return True

            ' The transaction's customer must exist in the local RMSCustomer store before the
            ' tender can continue.
            Dim localCustomer = EntityContext(Of RMSCustomer).LoadByLocalId(Session.Transaction.Customer.Id)
            If localCustomer Is Nothing Then
                RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "Unable to tender transaction - customer is not available locally.  Set the customer using the POS Connector for RMS.",
                                             MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' A local customer whose LorlaVelId is 0 skips this match check.
            If localCustomer.LorlaVelId <> 0 AndAlso localCustomer.LorlaVelId <> LoyaltyClient.CurrentCustomer.Id Then
                RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "Unable to tender transaction - customer set on the transaction is different than the selected lorlaVel customer.  Set the customer using the POS Connector for RMS.",
                                             MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' An addressed shipment with a package type other than NoShipping, while the
            ' transaction has no shipping entry, means the shipping line was removed after the
            ' address was set.
            If validShipments > 0 Then
                If GetTransInfo.PackageType <> OrderPackage.PackageType.NoShipping AndAlso Not (IsShippingOrder) Then
                    RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "Unable to tender transaction - shipping address was set, but the shipping entry was removed.  Reset the shipping address again or cancel the transaction.",
                                                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If

            ' Shipping orders need automatic loyalty calculation. Outside return mode they also
            ' need an addressed shipment, unless the package type is NoShipping.
            If IsShippingOrder() Then
                If LoyaltyClient.DeviceSettings.DisableAutoCalc Then
                    RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "Unable to tender transaction - shipping is not supported if automatic loyalty calculation is disabled.",
                                                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                If Not (ReturnMode) AndAlso validShipments = 0 Then
                    If GetTransInfo.PackageType <> OrderPackage.PackageType.NoShipping Then
                        RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "Unable to tender transaction - shipping entry was found, but the shipping information was not provided.  Set the shipping address and service using the POS Connector for RMS.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If

            ' Nothing means no product has conflicting tax flags. Any other value names the
            ' product, and that value is logged and shown to the cashier.
            Dim offset = FindTaxableFlagsConflictingInOrder(Session.Transaction)
            If offset Is Nothing Then Return True
            Logger.LogTrace(String.Format("TenderHookImpl.ValidateTransaction - Conflicting tax flags for {0}.", offset))
            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", String.Format("Unable to tender this transaction." & System.Environment.NewLine & System.Environment.NewLine & "The tax flag is inconsistent within the transaction for the product ({0}).  Set the tax flag to the same for the product {0} and retry.", offset),
                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Always returns True, so the return check in ExecuteHookAsync never blocks.
    ''' </summary>
    Private Function CheckReturn() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The entry is late-bound. The result is True when PriceSource is above Batch and also lies
    ''' outside the SaleOrDiscountPrice..AdHoc range, comparing enum order. Batch or lower, or any
    ''' value from SaleOrDiscountPrice through AdHoc, gives False.
    ''' </summary>
    Private Function EntryPriceOverride(entry As Object) As Boolean
        If entry.PriceSource > PriceSource.Batch AndAlso (entry.PriceSource < PriceSource.SaleOrDiscountPrice OrElse entry.PriceSource > PriceSource.AdHoc) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Wraps the customer in a save command with a fresh Guid. CheckBirthdateAsync uses it after
    ''' the birth date is entered.
    ''' </summary>
    Private Function BuildSaveCustomerCommand(customer As Customer) As SaveCustomerCommand
        Dim command = New SaveCustomerCommand()
        command.Uid = Guid.NewGuid()
        command.Customer = customer
        Return command
    End Function


    ''' <summary>
    ''' Returns AmountIn minus AmountOut of the tender with the configured loyalty name, or 0 when
    ''' no such tender exists. For example, 25 in and 5 out gives 20. CheckTenders shows the negated
    ''' value as the loyalty dollars returned.
    ''' </summary>
    Private Function GetVoidedOrderLoyaltyAmount() As Decimal
        Dim loyaltyTender As Object = FindTenderInTransaction(LoyaltyClient.DeviceSettings.LoyaltyTenderName)
        If loyaltyTender Is Nothing Then Return 0
        Return CDec(loyaltyTender.AmountIn) - CDec(loyaltyTender.AmountOut)
    End Function

    ''' <summary>
    ''' Runs only for sales when gift cards are enabled. It opens one gift form per unit of each
    ''' gift card entry and adds each accepted form's transaction to the info list. Cancelling any
    ''' form stops at once and returns False.
    ''' </summary>
    Private Function CheckGiftCardSales() As Boolean
        If Not LoyaltyClient.DeviceSettings.GiftEnabled Then Return True

        If Not (Session.Transaction.TransactionType() = POSTransaction.TransactionTypes.Sale) Then Return True

        Dim transInfo As POSTransInfo = GetTransInfo()

        For Each entry As Object In Session.Transaction.Entries
            ' The entry counts as an activation when its lookup code starts with the activate
            ' prefix, unless the increment prefix is longer and also matches. For example, with
            ' prefixes "GC" and "GCI", the code "GCI100" is handled as an increment.
            If (entry.Item.LookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardActivateLookupCode, StringComparison.InvariantCultureIgnoreCase)) AndAlso Not (LoyaltyClient.DeviceSettings.GiftCardIncrementLookupCode.Length > LoyaltyClient.DeviceSettings.GiftCardActivateLookupCode.Length AndAlso entry.Item.LookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardIncrementLookupCode, StringComparison.InvariantCultureIgnoreCase)) Then
                ' Math.Abs makes negative quantities prompt just as often as positive ones, so a
                ' quantity of -2 gives two forms.
                For i As Integer = 1 To Math.Abs(entry.QuantityPurchased)
                    Using giftForm As New GiftForm(LoyaltyClient)
                        giftForm.Cashier = Session.Cashier
                        ' The entry price sets both the card maximum and the default amount.
                        giftForm.CardMax = entry.Price
                        giftForm.CardAmount = entry.Price
                        ' The form is flagged as a return in return mode or when the transaction
                        ' is recalled as a stored or void-only transaction.
                        giftForm.IsReturn = Session.Transaction.ReturnMode OrElse Session.Transaction.RecallType = POSTransaction.RecallTypes.StoredTransaction OrElse Session.Transaction.RecallType = POSTransaction.RecallTypes.VoidOnlyTransaction
                        giftForm.Operation = GiftForm.Operations.Activate
                        giftForm.Configure()
                        If RMSHelpers.DisplayDialog(giftForm) <> DialogResult.OK Then Return False
                        transInfo.GiftCardTransactionList.Add(giftForm.Trans)
                    End Using
                Next
            ElseIf entry.Item.LookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardIncrementLookupCode) Then
                For i As Integer = 1 To Math.Abs(entry.QuantityPurchased)
                    Using giftForm As New GiftForm(LoyaltyClient)
                        giftForm.Cashier = Session.Cashier
                        giftForm.CardMax = entry.Price
                        giftForm.CardAmount = entry.Price
                        giftForm.IsReturn = Session.Transaction.ReturnMode OrElse Session.Transaction.RecallType = POSTransaction.RecallTypes.StoredTransaction OrElse Session.Transaction.RecallType = POSTransaction.RecallTypes.VoidOnlyTransaction
                        giftForm.Operation = GiftForm.Operations.Increment
                        giftForm.Configure()
                        If RMSHelpers.DisplayDialog(giftForm) <> DialogResult.OK Then Return False
                        transInfo.GiftCardTransactionList.Add(giftForm.Trans)
                    End Using
                Next
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Called just before CheckGiftCardSales so that entries from an earlier pass are not kept. It
    ''' also drops the loyalty use entries stored in the same list.
    ''' </summary>
    Private Sub ClearGiftCardTransactions()
        If LoyaltyClient.DeviceSettings.GiftEnabled Then
            GetTransInfo.GiftCardTransactionList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Matches tenders by description against the configured loyalty and gift card names, ignoring
    ''' case, and hides both from display. For a void-only recall with a nonzero AmountOut, the
    ''' tender is kept and the matching flag is set so CheckTenders handles it. Otherwise the tender
    ''' is reset.
    ''' </summary>
    Private Sub PrepareInternalTenders()
        Dim loyaltyTenderName = LoyaltyClient.DeviceSettings.LoyaltyTenderName
        Dim giftCardTenderName = LoyaltyClient.DeviceSettings.GiftCardTenderName

        For Each tender In Session.Transaction.Tenders
            Dim tenderDescription = tender.Description

            If String.Equals(tenderDescription, loyaltyTenderName, StringComparison.InvariantCultureIgnoreCase) Then
                If (Session.Transaction.RecallType = POSTransaction.RecallTypes.VoidOnlyTransaction And tender.AmountOut <> 0) Then
                    GetTransInfo.LoyaltyTender = True
                Else
                    tender.Reset()
                End If

                tender.Display = False
            ElseIf LoyaltyClient.DeviceSettings.GiftEnabled AndAlso String.Equals(tenderDescription, giftCardTenderName, StringComparison.InvariantCultureIgnoreCase) Then
                If (Session.Transaction.RecallType = POSTransaction.RecallTypes.VoidOnlyTransaction And tender.AmountOut <> 0) Then
                    GetTransInfo.GiftCardTender = True
                Else
                    tender.Reset()
                End If

                tender.Display = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True at once when the setting is Never. It also returns True, storing the known
    ''' email, when the setting is Automatically and an email exists. Otherwise a dialog asks: Yes
    ''' stores the edited address, No stores an empty one, and any other result returns False.
    ''' </summary>
    Private Function PromptForReceiptEmail() As Boolean
        If NeverSendDigitalReceipts() Then Return True

        If AutomaticallySendDigitalReceipt(GetCustomerEmailForReceipt()) Then
            GetTransInfo.ReceiptEmail = GetCustomerEmailForReceipt()
            Return True
        End If

        Using dialog = New DigitalReceiptEmail()
            dialog.ReceiptEmail = GetCustomerEmailForReceipt()

            Select Case RMSHelpers.DisplayDialog(dialog)
                Case DialogResult.Yes
                    GetTransInfo.ReceiptEmail = dialog.ReceiptEmail
                    Return True
                Case DialogResult.No
                    GetTransInfo.ReceiptEmail = ""
                    Return True
                Case Else
                    Return False
            End Select
        End Using
    End Function

    Private Function NeverSendDigitalReceipts() As Boolean
        Return LoyaltyClient.DeviceSettings.SendDigitalReceipts = RMSDeviceSettings.SendDigitalReceiptsOption.Never
    End Function

    ''' <summary>
    ''' A null or empty email never triggers automatic sending, even under the Automatically
    ''' setting.
    ''' </summary>
    Private Function AutomaticallySendDigitalReceipt(email As String) As Boolean
        If String.IsNullOrEmpty(email) Then Return False
        Return LoyaltyClient.DeviceSettings.SendDigitalReceipts = RMSDeviceSettings.SendDigitalReceiptsOption.Automatically
    End Function

    ''' <summary>
    ''' An address already on the transaction info wins over the loyalty customer's email. With
    ''' neither, the result is Nothing.
    ''' </summary>
    Private Function GetCustomerEmailForReceipt() As String
        Dim transInfo As POSTransInfo = GetTransInfo()

        If Not String.IsNullOrEmpty(transInfo.ReceiptEmail) Then Return transInfo.ReceiptEmail
        If LoyaltyClient.CurrentCustomer Is Nothing Then Return Nothing
        Return LoyaltyClient.CurrentCustomer.EmailAddress
    End Function

    ''' <summary>
    ''' When EnabledAndOnline is False the tender passes untouched. A bypassed transaction still has
    ''' to meet the customer requirement.
    ''' </summary>
    Private Async Function ProcessAsync() As Task(Of Boolean)
        Dim transactionStartTime = DateTime.Now

        If Not LoyaltyClient.EnabledAndOnline Then Return True
        If LoyaltyClient.BypassCurrentTransaction AndAlso Not (CheckRequiredCustomer()) Then Return False

        ' A void-only recall runs InitializeTransInfo(False) before PrepareInternalTenders sets
        ' the tender flags from the recalled tenders.
        If Session.Transaction.RecallType = POSTransaction.RecallTypes.VoidOnlyTransaction Then
            InitializeTransInfo(False)
        End If

        PrepareInternalTenders()

        ' When RMSHelpers reports an invalid database version, the result is True after the
        ' tenders are prepared and all later checks are skipped.
        If RMSHelpers.CheckForInvalidDbVersion() Then Return True

        Dim validShipments = 0
        ' Only shipments with an address are counted. For example, a cart with three shipments and
        ' one address gives 1, and a missing cart leaves 0.
        Dim cart = Await LoyaltyClient.LoyaltyService.CartResource.GetAsync(LoyaltyClient.CurrentCartUid)

        If cart IsNot Nothing Then
            validShipments = cart.Cart.Shipments.Where(Function(c) c.Address IsNot Nothing).ToList.Count()
        End If

        ' A shipping order can be returned only through a void-only recall. A sale shipping order
        ' needs an addressed shipment unless the package type is NoShipping.
        If IsShippingOrder() Then
            If ReturnMode Then
                If Session.Transaction.RecallType <> POSTransaction.RecallTypes.VoidOnlyTransaction Then
                    RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "Unable to tender return transaction - shipping entry was found, but lorlaVel shipping orders cannot be returned.  Void the transaction to completely return the order in lorlaVel.",
                                                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            Else
                If validShipments = 0 Then
                    If GetTransInfo.PackageType <> OrderPackage.PackageType.NoShipping Then
                        RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "Unable to tender transaction - shipping entry was found, but the shipping information was not provided.",
                                                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If
        End If


        ' When TransReturn is set, MultiStoreReturn checks the return first, and a failed check
        ' blocks the tender.
        If GetTransInfo.TransReturn IsNot Nothing Then
            Using msReturn As New MultiStoreReturn(LoyaltyClient, Session)
                If Not msReturn.ValidateReturn Then
                    Return False
                End If
            End Using
        End If

        ' When the transaction has a customer but no loyalty customer is selected, the account
        ' number is resolved. Resolved selects the customer and stores the RMS id, and Cancelled
        ' blocks the tender. Any other status shows the message and continues without a customer.
        If LoyaltyClient.CurrentCustomer Is Nothing AndAlso Session.Transaction.Customer.Id <> 0 Then
            Dim resolution As CustomerResolution = ResolveCustomer(Session.Transaction.Customer.AccountNumber())
            Select Case resolution.Status
                Case CustomerResolution.ResolutionStatus.Resolved
                    LoyaltyClient.SetCurrentCustomer(resolution.Customer)
                    GetTransInfo.RMSCustomerId = Session.Transaction.Customer.Id
                Case CustomerResolution.ResolutionStatus.Cancelled
                    Return False
                Case Else
                    RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", resolution.Message, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        End If

        'Call the primary RMS hook
        Try
            ' An exception from the main sequence is logged, shown and turned into False. The
            ' elapsed time is logged only when the sequence completes normally.
            Dim execute = Await ExecuteHookAsync(validShipments)
            LogProcessTime("TenderHook", transactionStartTime)
            Return execute
        Catch ex As Exception
            Logger.LogErrorEx(ex, "TenderHook")
            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "An error has occured while tendering this sale.  Please try again.  If this problem persists, contact technical support for assistance", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Other transaction types pass untouched. Validation comes first, then loyalty calculation,
    ''' then the gift card and tender prompts, and cart approval runs last.
    ''' </summary>
    Private Async Function ExecuteHookAsync(validShipments As Integer) As Task(Of Boolean)
        'Handle sale or returns/voids
        If Not ((Session.Transaction.TransactionType() = POSTransaction.TransactionTypes.Sale) OrElse (Session.Transaction.TransactionType() = POSTransaction.TransactionTypes.Tender)) Then Return True

        If Not (Await ValidateCustomerAsync()) Then Return False
        If Not ValidateTransaction(validShipments) Then Return False
        ' With no entries, only gift card or loyalty tenders already flagged, for example by a
        ' void-only recall, need handling.
        If Session.Transaction.Entries.Count = 0 Then
            If GetTransInfo.GiftCardTender OrElse GetTransInfo.LoyaltyTender Then
                If Not Await CheckTenders() Then Return False
            End If
            Return True
        End If

        ' Loyalty service calls follow, so transactions that are not EnabledAndOnline, or are
        ' bypassed, pass here.
        If Not LoyaltyClient.EnabledAndOnline OrElse LoyaltyClient.BypassCurrentTransaction Then Return True

        'Handle regular transactions
        If Not (Await ProcessLoyaltyCalcAsync()) Then Return False

        'Validate returns
        If ReturnMode AndAlso Not (CheckReturn()) Then Return False

        'Skip actual processing for work order transactions
        If Not LoyaltyClient.EnabledAndOnline OrElse LoyaltyClient.BypassCurrentTransaction Then Return True

        ' Work orders pass without gift card prompts, tender dialogs or cart approval.
        If IsWorkOrder Then Return True

        'gift card sale
        ClearGiftCardTransactions()
        If Not CheckGiftCardSales() Then Return False

        'Check tenders
        If Not Await CheckTenders() Then Return False

        ' With automatic calculation disabled there is no cart approval, and an unapproved cart
        ' blocks the tender.
        If LoyaltyClient.DeviceSettings.DisableAutoCalc Then Return True

        Dim approval = Await ApproveCartAsync()
        If Not approval.Approved Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks the customer requirement first, then the birth date.
    ''' </summary>
    Private Async Function ValidateCustomerAsync() As Task(Of Boolean)
        If Not CheckRequiredCustomer() Then Return False
        If Not Await CheckBirthdateAsync() Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Recalculates loyalty only for Sale or Tender transactions that have entries, with automatic
    ''' calculation on and no bypass. On an exception the cashier chooses: No blocks the tender, and
    ''' Yes continues without the calculation.
    ''' </summary>
    Private Async Function ProcessLoyaltyCalcAsync() As Task(Of Boolean)
        Try
            'Only process discounts when a a sale is occuring
            If Not (Session.Transaction.TransactionType() = POSTransaction.TransactionTypes.Sale) AndAlso Not (Session.Transaction.TransactionType() = POSTransaction.TransactionTypes.Tender) Then Logger.LogTrace(String.Format("TenderHook.ProcessDiscounts - Skip processing on everything but Sales Transactions (transaction type = {0})", Session.Transaction.TransactionType)) : Return True
            If Session.Transaction.Entries.Count = 0 Then Return True
            If DisableAutoLoyaltyCalc() Then Return True
            If LoyaltyClient.BypassCurrentTransaction Then Return True
            Logger.LogTrace(String.Format("TenderHook.ProcessDiscounts - Found sales transaction (transaction type = {0})", Session.Transaction.TransactionType))
            Return Await ProcessLoyaltyAsync(True)
        Catch ex As Exception
            Dim errorMessage = "A critical error has occured: " & ex.Message & System.Environment.NewLine & System.Environment.NewLine & "Contine to tender this sale?"
            If RMSHelpers.DisplayMessageBox("lorlaVel POS Connector for RMS", errorMessage, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return False
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' For sales with a selected customer, a required but missing birth date must be entered, and
    ''' cancelling blocks the tender. The date is saved and the returned entity becomes the current
    ''' customer. A save failure is shown but does not block.
    ''' </summary>
    Private Async Function CheckBirthdateAsync() As Task(Of Boolean)
        If LoyaltyClient.CurrentCustomer Is Nothing Then Return True
        If Session.Transaction.TransactionType() <> POSTransaction.TransactionTypes.Sale Then Return True

        If LoyaltyClient.DeviceSettings.RequireBirthDate AndAlso Not LoyaltyClient.CurrentCustomer.BirthDate.HasValue Then
            Using form As New BirthDateForm()
                If form.ShowDialog() = DialogResult.Cancel Then Return False

                LoyaltyClient.CurrentCustomer.BirthDate = form.BirthDate
                Try
                    Dim resolution = Await LoyaltyClient.LoyaltyService.CustomerResource.SaveAsync(BuildSaveCustomerCommand(LoyaltyClient.CurrentCustomer))
                    LoyaltyClient.SetCurrentCustomer(resolution.Entity)
                Catch ex As Exception
                    RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", String.Format("Unable to update birthdate. {0}", ex.Message), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End Using
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs only for sales. The loyalty part runs when the loyalty tender flag is set or when a
    ''' void-only recall is a shipping order. The gift card part runs on its own flag, and each part
    ''' posts its total through SetTenderAmount.
    ''' </summary>
    Private Async Function CheckTenders() As Task(Of Boolean)
        If Not (Session.Transaction.TransactionType() = POSTransaction.TransactionTypes.Sale) Then Return True

        Dim giftCardTenderSum As Decimal = 0
        If POSTransInfo.Current.LoyaltyTender OrElse (Session.Transaction.RecallType() = POSTransaction.RecallTypes.VoidOnlyTransaction AndAlso IsShippingOrder()) Then
            ' The loyalty tender needs a selected customer. Focus returns to RMS so the cashier
            ' can pick one.
            If LoyaltyClient.CurrentCustomer Is Nothing Then
                RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "lorlaVel Loyalty Tender requires the selection of an lorlaVel customer.  Select a customer using the Find Customer button or turn off the Loyalty Tender for this transaction.",
                                             MessageBoxButtons.OK, MessageBoxIcon.Error)
                RMSHelpers.SetFocusToRMS()
                Return False
            Else
                ' Voiding a shipping order takes the loyalty amount from the recalled tender
                ' instead of prompting. For example, 20 gives a LoyaltyTenderAmount of 20, shown
                ' negated as currency.
                If IsShippingOrder() And Session.Transaction.RecallType = POSTransaction.RecallTypes.VoidOnlyTransaction Then
                    POSTransInfo.Current.LoyaltyTenderAmount = GetVoidedOrderLoyaltyAmount()
                    If POSTransInfo.Current.LoyaltyTenderAmount <> 0 Then
                        RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", String.Format("This transaction will cancel the shipping order and return {0:C} in loyalty dollars.", -POSTransInfo.Current.LoyaltyTenderAmount), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    ' The fetched customer supplies the available balance, and a missing customer
                    ' shows 0.
                    Dim customer = Await LoyaltyClient.LoyaltyService.CustomerResource.GetAsync(LoyaltyClient.CurrentCustomer.Uid)

                    Using dialogLoyalty As New LoyaltyTender()
                        dialogLoyalty.LoyaltyAvailable = If(customer Is Nothing, 0, customer.CurrentLoyaltyCurrency)
                        ' The total is TotalDue plus the loyalty applied earlier. For example, 30
                        ' due with 20 applied gives 50, and the dialog starts at 20 applied.
                        dialogLoyalty.TransactionTotal = Session.Transaction.TotalDue + POSTransInfo.Current.LoyaltyTenderAmount
                        dialogLoyalty.LoyaltyApplied = POSTransInfo.Current.LoyaltyTenderAmount

                        If RMSHelpers.DisplayDialog(dialogLoyalty) = DialogResult.OK Then
                            POSTransInfo.Current.LoyaltyTenderAmount = dialogLoyalty.LoyaltyApplied

                            ' The RMS tender record supplies the Code stored on the loyalty use
                            ' entry.
                            Dim tenderMapper As DBEntityMapper = DBEntityMapper.GetMapper(Of RMSTender)()
                            Dim posTender As POSTender = FindTenderInTransaction(LoyaltyClient.DeviceSettings.LoyaltyTenderName)
                            Dim RMSLoyaltyTender As RMSTender = tenderMapper.Load(posTender.TenderId)

                            ' The loyalty use is recorded in the same list as gift card
                            ' transactions. The amount replaces the one applied before, so its
                            ' earlier use entry goes too.
                            POSTransInfo.Current.GiftCardTransactionList.RemoveAll(Function(t) t.Action = TenderActions.Use)
                            POSTransInfo.Current.GiftCardTransactionList.Add(New TenderTransaction(TenderTransactionType.LoyaltyTender, TenderActions.Use, RMSLoyaltyTender.Code,
                                                                                                   String.Empty, False, dialogLoyalty.LoyaltyApplied))
                        Else
                            Return False
                        End If
                    End Using
                End If
            End If
            ' Posts the loyalty amount, whether changed or not, to the loyalty tender with an
            ' empty third argument.
            SetTenderAmount(LoyaltyClient.DeviceSettings.LoyaltyTenderName, POSTransInfo.Current.LoyaltyTenderAmount, "")
        End If

        ' Each accepted form adds its transaction to the list and its amount to the running sum.
        ' The loop ends when the cashier asks for no more cards, and cancelling any form returns
        ' False.
        If POSTransInfo.Current.GiftCardTender Then
            Dim cardAmountUsedOnPreviousForms As Decimal = 0
            Dim cardCode As String = ""

            Do
                Using giftForm As New GiftForm(LoyaltyClient)
                    giftForm.Cashier = Session.Cashier
                    giftForm.IsReturn = Session.Transaction.ReturnMode OrElse Session.Transaction.RecallType() = POSTransaction.RecallTypes.StoredTransaction OrElse Session.Transaction.RecallType() = POSTransaction.RecallTypes.VoidOnlyTransaction OrElse Session.Transaction.TotalDue < 0
                    ' The offered amount is the absolute total due minus earlier tendered amounts.
                    ' For example, 100 due after a 60 card leaves 40, and the absolute value keeps
                    ' refunds positive too.
                    giftForm.CardMax = Math.Abs(Session.Transaction.TotalDue()) - giftCardTenderSum - cardAmountUsedOnPreviousForms
                    giftForm.CardAmount = Math.Abs(Session.Transaction.TotalDue()) - giftCardTenderSum - cardAmountUsedOnPreviousForms

                    giftForm.Operation = GiftForm.Operations.Tender

                    If RMSHelpers.DisplayDialog(giftForm) = DialogResult.OK Then
                        ' Only the last card's number is kept and passed to SetTenderAmount.
                        cardCode = giftForm.Trans.Number
                        GetTransInfo.GiftCardTransactionList.Add(giftForm.Trans)

                        cardAmountUsedOnPreviousForms += giftForm.CardAmount

                        If Not giftForm.ProcessMoreCards Then Exit Do
                    Else
                        Return False
                    End If
                End Using
            Loop

            ' Refund cases post the sum as a negative amount. For example, cards of 30 and 10 on a
            ' return give -40.
            If Session.Transaction.ReturnMode OrElse Session.Transaction.RecallType() = POSTransaction.RecallTypes.StoredTransaction OrElse Session.Transaction.RecallType() = POSTransaction.RecallTypes.VoidOnlyTransaction OrElse Session.Transaction.TotalDue < 0 Then
                SetTenderAmount(LoyaltyClient.DeviceSettings.GiftCardTenderName, -cardAmountUsedOnPreviousForms, cardCode)
            Else
                SetTenderAmount(LoyaltyClient.DeviceSettings.GiftCardTenderName, cardAmountUsedOnPreviousForms, cardCode)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Each approval request gets a new Uid and targets the current cart, and ExecuteHookAsync
    ''' blocks the tender when Approved is False.
    ''' </summary>
    Private Async Function ApproveCartAsync() As Task(Of CartApproval)
        Dim command As ApproveCartCommand = New ApproveCartCommand()
        command.Uid = Guid.NewGuid()
        command.CartUid = LoyaltyClient.CurrentCartUid
        Return Await LoyaltyClient.LoyaltyService.CartResource.ApproveAsync(command)
    End Function
End Class
