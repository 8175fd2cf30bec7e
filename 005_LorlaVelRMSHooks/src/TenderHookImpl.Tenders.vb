' Runs the tender hooks for a point-of-sale transaction. Validation chains the quick-signup,
' required-customer and birthdate checks. Acceptance asks for a missing customer birthdate on type
' 1 transactions and saves it. Voiding opens the loyalty and gift card tender dialogs, which
' update the shared per-transaction state in POSTransInfo.Current, then writes the totals to the
' register's tenders through SetTenderAmount. Each hook returns False when a check fails or a
' dialog is cancelled.
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.Connectors.LoyaltyEngine
Imports LorlaVel.VSFramework.OrderProcessing
Imports System.Threading.Tasks
Imports System.Threading

Partial Public Class TenderHookImpl
    Inherits BaseHookImpl

#Region " Validate Tender Hook "

    Public Async Function ValidateTender() As Task(Of Boolean)

        ' OrElse short-circuits left to right, so the awaited birthdate check runs only after
        ' quick signup and required customer have passed.
        If Not CheckQuickSignup() OrElse Not CheckRequiredCustomer() OrElse Not Await CheckBirthdate() Then Return False

        Return True

    End Function

#End Region

#Region " Tender Accepted Hook "

    Public Async Function AcceptTender() As Task(Of Boolean)

        ' Acceptance passes straight through unless a customer is loaded, the transaction type is
        ' 1 and the birthdate setting is on.
        If GetTransInfo.LoadedCustomer IsNot Nothing AndAlso Session.Transaction.TransactionType = 1 AndAlso HookUserSettings.Current.BirthDateRequired Then

            Dim nullDate As DateTime? = GetTransInfo.LoadedCustomer.BirthDate

            If Not nullDate.HasValue Then

                Using bdForm As New BirthDateForm

                    ' Cancelling the birthdate dialog rejects the tender.
                    If bdForm.ShowDialog() = DialogResult.Cancel Then Return False

                    GetTransInfo.LoadedCustomer.BirthDate = bdForm.BirthDate

                    Try

                        ' The customer returned by the service replaces the loaded one. A failed
                        ' save only warns and the tender is still accepted, with the new birthdate
                        ' kept on the local object.
                        GetTransInfo.LoadedCustomer = Await LoyaltyClient.Service.CustomerResource.SaveAsync(GetTransInfo.LoadedCustomer)

                    Catch ex As Exception

                        RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", String.Format("Unable to update birthdate. {0}", ex.Message), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End Try

                End Using

            End If

        End If

        Return True

    End Function

#End Region

#Region " Void Tender Hook "

    ''' <summary>
    ''' Not Async; it hands back CheckLoyaltyTender's task directly.
    ''' </summary>
    Public Function VoidTender() As Task(Of Boolean)

        Return CheckLoyaltyTender()

    End Function

#End Region

#Region " Custom Handlers "

    Private Async Function CheckLoyaltyTender() As Task(Of Boolean)

        ' Transaction types other than 1 skip both loyalty and gift card handling.
        If Session.Transaction.TransactionType <> 1 Then Return True

        Dim giftTender As Decimal = 0D

        ' Loyalty handling also runs for a recall type 3 of a shipping order even when the loyalty
        ' tender flag is off.
        If POSTransInfo.Current.LoyaltyTender OrElse _
           (Session.Transaction.RecallType = 3 AndAlso IsShippingOrder()) Then

            ' A loyalty tender needs a loaded customer; without one the user is told, focus
            ' returns to the register and the hook returns False.
            If POSTransInfo.Current.LoadedCustomer Is Nothing Then
                RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", "lorlaVel Loyalty Tender requires the selection of an lorlaVel customer.  Select a customer using the Find Customer button or turn off the Loyalty Tender for this transaction.", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                RMSHelpers.SetFocusToRMS()
                Return False
            End If


            ' this code block enables lorlaVel to process voided orders in the RMS
            If IsShippingOrder() And Session.Transaction.RecallType = 3 Then

                ' Here the amount comes from the order instead of a dialog. A nonzero amount is
                ' shown negated, so a stored -12.50 reads as returning 12.50.
                POSTransInfo.Current.LoyaltyTenderAmount = GetVoidedOrderLoyaltyAmount()

                If POSTransInfo.Current.LoyaltyTenderAmount <> 0D Then

                    RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", String.Format("This transaction will cancel the shipping order and return {0:C} in loyalty dollars.", -POSTransInfo.Current.LoyaltyTenderAmount), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If

            Else

                Using giftForm As New LoyaltyTender
                    Dim loyaltyAvailable = Await GetAvailableLoyaltyCurrencyFromDirector()
                    giftForm.LoyaltyAvailable = loyaltyAvailable

                    ' Adding back the amount already applied keeps it from being counted twice: 40
                    ' due with 10 applied offers a total of 50.
                    giftForm.TransactionTotal = CDec(Session.Transaction.TotalDue + POSTransInfo.Current.LoyaltyTenderAmount)
                    giftForm.LoyaltyApplied = POSTransInfo.Current.LoyaltyTenderAmount

                    Dim tenderResult As DialogResult = RMSHelpers.DisplayDialog(giftForm)
                    If tenderResult = DialogResult.OK Then
                        POSTransInfo.Current.LoyaltyTenderAmount = giftForm.LoyaltyApplied
                        ' The amount replaces the one applied before, so its earlier reduce entry goes too.
                        POSTransInfo.Current.GiftCardTransactionList.RemoveAll(Function(t) t.Action = TenderActions.Reduce)
                        ' The new amount is recorded as a single Reduce entry with a blank number.
                        POSTransInfo.Current.GiftCardTransactionList.Add(New TenderTransaction(TenderTransactionType.GiftCard, TenderActions.Reduce, String.Empty, False, giftForm.LoyaltyApplied))
                    Else
                        Return False
                    End If
                End Using

            End If

            ' Writes the loyalty amount, from the order or the dialog, to the configured loyalty
            ' tender.
            SetTenderAmount(RMSConnectorSettings.Current.LoyaltyTenderName, POSTransInfo.Current.LoyaltyTenderAmount, "")

        End If

        If POSTransInfo.Current.GiftCardTender Then

            Dim giftCardsTotal As Decimal = 0D
            Dim GiftCardNumber As String = ""
            ' The starting length lets a cancel remove only the entries added by this loop.
            Dim startCount As Integer = GetTransInfo.GiftCardTransactionList.Count

            Do

                Using giftForm As New GiftForm(LoyaltyClient)
                    giftForm.Cashier = Session.Cashier
                    giftForm.IsReturn = Session.Transaction.ReturnMode OrElse Session.Transaction.RecallType = 1 OrElse Session.Transaction.RecallType = 3 OrElse Session.Transaction.TotalDue < 0  ' returns, voids and recalls
                    ' giftTender stays 0, so each card is capped at the absolute amount due less
                    ' cards already added: 100 due after a 30 card leaves 70.
                    giftForm.CardMax = Math.Abs(Session.Transaction.TotalDue) - giftTender - giftCardsTotal
                    giftForm.CardAmount = Math.Abs(Session.Transaction.TotalDue) - giftTender - giftCardsTotal
                    giftForm.Operation = GiftForm.Operations.Add
                    Dim giftResult As DialogResult = RMSHelpers.DisplayDialog(giftForm)
                    If giftResult = DialogResult.OK Then
                        ' Only the last card's number reaches SetTenderAmount, while the total
                        ' covers every card added.
                        GiftCardNumber = giftForm.GiftTrans.Number
                        GetTransInfo.GiftCardTransactionList.Add(giftForm.GiftTrans)
                        giftCardsTotal += giftForm.CardAmount
                        If Not giftForm.ProcessMoreCards Then Exit Do
                    Else
                        ' Cancelling returns False and drops cards added on earlier passes from
                        ' the list.
                        GetTransInfo.GiftCardTransactionList.RemoveRange(startCount, GetTransInfo.GiftCardTransactionList.Count - startCount)
                        Return False
                    End If
                End Using

            Loop

            ' Returns, voids, recalls and negative totals post the gift card total as negative,
            ' matching the IsReturn flag given to the dialog.
            If Session.Transaction.ReturnMode OrElse Session.Transaction.RecallType = 1 OrElse Session.Transaction.RecallType = 3 OrElse Session.Transaction.TotalDue < 0 Then
                SetTenderAmount(RMSConnectorSettings.Current.GiftCardTenderName, -giftCardsTotal, GiftCardNumber)
            Else
                SetTenderAmount(RMSConnectorSettings.Current.GiftCardTenderName, giftCardsTotal, GiftCardNumber)
            End If

        End If

        Return True

    End Function

    Private Async Function GetAvailableLoyaltyCurrencyFromDirector() As Task(Of Decimal)
        ' Entities.None is passed as the load option; an unknown customer yields 0 available.
        Dim c = Await LoyaltyClient.LegacyService.LoadCustomerByUidAsync(POSTransInfo.Current.LoadedCustomer.Uid, VSFramework.OrderProcessing.Customer.Entities.None, CancellationToken.None)

        If c Is Nothing Then
            Return 0
        Else
            Return c.LoyaltyDollars
        End If

    End Function

#End Region

End Class
