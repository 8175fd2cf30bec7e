' Decides whether a sale or return may go on to tender by running customer and transaction checks,
' recalculating loyalty discounts, and checking gift card and tender lines.
' CalculateDiscountsAsync is the entry point; it runs ValidateCustomerAsync first and then
' ProcessDiscountsAsync, which builds a cart calculation from the session entries, applies
' discounts and writes the result back into the RMS transaction. False stops tendering and True
' lets it continue. Some steps ask the cashier with a Yes/No dialog instead of failing outright.
' State is shared through Session.Transaction and GetTransInfo.
Imports LorlaVel.Connectors.LoyaltyEngine
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.Logging

Partial Public Class TenderHookImpl
    Inherits BaseHookImpl

    ''' <summary>
    ''' Other transaction types pass straight through, and the NoLoyaltyProcessing setting returns
    ''' True only after the customer and transaction checks have run.
    ''' </summary>
    Private Async Function CalculateDiscountsAsync() As System.Threading.Tasks.Task(Of Boolean)
        If Session.Transaction.TransactionType <> SaleType.Sale AndAlso Session.Transaction.TransactionType <> SaleType.Return Then
            Return True
        End If

        If Not Await ValidateCustomerAsync() Then Return False
        If Not ValidateTransaction() Then Return False
        If RMSConnectorSettings.Current.NoLoyaltyProcessing Then Return True

        ' With no entries, discounts are skipped, but gift card or loyalty tenders must still pass
        ' CheckTenders.
        If Session.Transaction.Entries.Count = 0 Then
            If GetTransInfo.GiftCardTender() OrElse GetTransInfo.LoyaltyTender() Then
                If Not CheckTenders() Then Return False
            End If

            Return True
        End If

        ' Recall type 3 skips discount processing and the return check, but still reaches the gift
        ' card and tender checks unless it is a work order.
        If Session.Transaction.RecallType <> 3 Then
            If Not Await ProcessDiscountsAsync() Then Return False
            If ReturnMode() Then
                If Not CheckReturn() Then Return False
            End If
        End If

        If IsWorkOrder Then Return True

        ' Gift card transactions are cleared before CheckGiftCardSales and CheckTenders run.
        ClearGiftCardTransactions()

        If Not CheckGiftCardSales() Then Return False
        If Not CheckTenders() Then Return False
        If RMSConnectorSettings.Current.DisableAutoLoyaltyCalc Then Return True

        Return True
    End Function

    Private Async Function ValidateCustomerAsync() As System.Threading.Tasks.Task(Of Boolean)
        If Not CheckQuickSignup() Then Return False
        If Not CheckRequiredCustomer() Then Return False
        If Not Await CheckBirthdateAsync() Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Returns False when the cashier declines to continue or when CalculateDiscounts yields
    ''' Nothing. Any exception is reported, and the cashier chooses whether to keep tendering.
    ''' </summary>
    Private Async Function ProcessDiscountsAsync() As System.Threading.Tasks.Task(Of Boolean)
        Try
            If Session.Transaction.TransactionType <> SaleType.Sale AndAlso
                Session.Transaction.TransactionType <> SaleType.Return Then
                Logger.LogTrace(LogCategory.HOOKS, LogTraceLevel.Level4,
                    "TenderHook.ProcessDiscounts",
                    "Skip processing on everything but Sales Transactions (transaction type = {0})",
                    Session.Transaction.TransactionType)
                Return True
            End If

            If Session.Transaction.RecallType = 3 Then
                Return True
            End If

            If Session.Transaction.Entries.Count = 0 Then Return True
            If DisableAutoLoyaltyCalc() Then Return True

            Dim negativeQuantity As Boolean = False
            Dim positiveQuantity As Boolean = False

            ' Price-overridden entries are ignored when classifying quantities. For quantities 2
            ' and -1 both flags are set and the mixed-sign prompt appears. For quantities -1 and
            ' -3 only negativeQuantity is set, so CalculateDiscounts is told the cart is all
            ' negative.
            For Each entry In Session.Transaction.Entries
                If EntryPriceOverride(entry) Then
                    Continue For
                End If

                If entry.QuantityPurchased < 0 Then
                    negativeQuantity = True
                ElseIf entry.QuantityPurchased > 0 Then
                    positiveQuantity = True
                End If
            Next

            If negativeQuantity AndAlso positiveQuantity Then
                ' Balance updates are turned off before the prompt, so they stay off even if the
                ' cashier answers Yes and discounts are still calculated below.
                GetTransInfo.UpdateBalances = False

                Dim r As DialogResult =
                        MessageBox.Show(
                            "Discounts are not calculated on sales with both positive and negative quantities." _
                            & Environment.NewLine & Environment.NewLine _
                            & "If you want to calculate and apply discounts, split the transaction with the negative and positive quantities on different transactions." _
                            & "  Do you want to continue without applying discounts to this transaction?",
                            "lorlaVel POS Connector for RMS",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If r = DialogResult.No Then
                    Return False
                End If
            End If

            Logger.LogTrace(LogCategory.HOOKS, LogTraceLevel.Level4,
                "TenderHook.ProcessDiscounts",
                "Found sales transaction (transaction type = {0})",
                Session.Transaction.TransactionType)

            ' The cart is built first and then passed to CalculateDiscounts with return mode.
            ' CartToRmsTransaction runs only on a non-Nothing result.
            Dim cart As CartCalculation = Await BuildCartCalculation(False)

            Dim cartCalc As CartCalculation = CalculateDiscounts(cart, False,
                negativeQuantity AndAlso Not positiveQuantity,
                ReturnMode())

            If cartCalc Is Nothing Then
                Return False
            End If

            Call CartToRmsTransaction(cartCalc)
        Catch ex As Exception
            ' Answering Yes falls through to Return True, so tendering continues without the
            ' discount result.
            Dim message As String =
                    "A critical error has occured: " & ex.Message & Environment.NewLine &
                    Environment.NewLine & "Contine to tender this sale?"

            If RMSHelpers.DisplayMessageBox("lorlaVel POS Connector for RMS", message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) =
                DialogResult.No Then

                Return False
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Applies only to sales with a loaded customer and only when the birth date setting is on. A
    ''' missing birth date must be entered through the dialog; cancelling it blocks tendering.
    ''' </summary>
    Private Async Function CheckBirthdateAsync() As System.Threading.Tasks.Task(Of Boolean)
        If GetTransInfo.LoadedCustomer Is Nothing Then Return True
        If Session.Transaction.TransactionType <> SaleType.Sale Then Return True

        If HookUserSettings.Current.BirthDateRequired Then
            Dim birthDate As Date? = GetTransInfo.LoadedCustomer.BirthDate

            If Not birthDate.HasValue Then
                Using dialog As New BirthDateForm
                    If dialog.ShowDialog() = DialogResult.Cancel Then Return False
                    GetTransInfo.LoadedCustomer.BirthDate = dialog.BirthDate

                    ' The entered date is set on the loaded customer before the save. A failed
                    ' save only warns and still returns True.
                    Try
                        GetTransInfo.LoadedCustomer =
                            Await LoyaltyClient.Service.CustomerResource.SaveAsync(GetTransInfo.LoadedCustomer)
                    Catch ex As Exception
                        RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", String.Format("Unable to update birthdate. {0}", ex.Message), MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
                    End Try
                End Using
            End If
        End If

        Return True
    End Function

End Class
