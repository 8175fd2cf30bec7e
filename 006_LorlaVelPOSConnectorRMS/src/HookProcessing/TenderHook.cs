/*
 * Runs the loyalty-engine checks a point-of-sale transaction must pass before it is tendered, and
 * lets the cashier apply loyalty-dollar and gift-card tenders and activate or add value to gift
 * cards through dialogs. Process is the entry point. It calls PreTender, which resets earlier
 * loyalty and gift tenders and enforces a required customer, and then Tender, which calculates the
 * cart, checks shipping and returns, resolves the customer, and hands off to ExecuteHook's ordered
 * chain of checks that ends in cart approval. State moves between steps through the
 * transaction-info objects and the loyalty client's current customer and cart. Any step returning
 * false stops the tender, and exceptions become a message box and a false result.
 */
using lorlaVel.Connectors.LoyaltyEngine;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.VSFramework;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Logging;
using LorlaVel.VSFramework.Mapper;
using LorlaVel.VSFramework.OrderProcessing;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using Customer = lorlaVel.Connectors.LoyaltyEngine.Customer;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    /// <summary>
    /// Hook that gates tendering. Each private check returns false to stop, and Process reports
    /// true only when the chain passed or cart-approval alerts were accepted.
    /// </summary>
    public class TenderHook : LoyaltyEngineHook
    {
        /// <summary>
        /// Set only by ExecuteHook's ApproveCart call. Process reads its alerts after a failed
        /// Tender. It is null when the chain stopped before approval, and Process then returns
        /// false.
        /// </summary>
        CartApproval _cartApproval;

        /// <summary>
        /// Binds the hook to the shared loyalty client from CompositeRoot and to the POS session
        /// object it receives.
        /// </summary>
        public TenderHook(object rmsSession)
            : base(CompositeRoot.Client, rmsSession) { }

        public bool Process()
        {
            try
            {
                if (!PreTender())
                {
                    return false;
                }

                // A failed Tender can still end in success. If the cart approval carries at least
                // one alert, DisplayAlerts decides the result, and its true return makes Process
                // return true. With no approval or no alerts, the failure stands.
                if (!Tender())
                {
                    // The null-conditional chain yields a null count when there is no approval or
                    // alert list, and the comparison with 0 is then false.
                    if (_cartApproval?.Alerts?.Count > 0)
                    {
                        if (!DisplayAlerts(_cartApproval.Alerts))
                        {
                            return false;
                        }
                    }
                    else
                    {
                        return false;
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                // Exceptions from either PreTender or Tender end up here. The cashier sees the
                // message and the tender is blocked.
                RMSHelpers.DisplayMessageBox(
                    ShortConnectorTitle,
                    "Exception processing hook: " + ex.Message,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
                return false;
            }
        }

        /// <summary>
        /// With loyalty disabled nothing is checked. Otherwise earlier loyalty and gift tenders are
        /// reset first. If the device requires a customer, one with a non-empty Uid must be
        /// present. The cashier gets one Find Customer attempt before the tender is refused.
        /// </summary>
        bool PreTender()
        {
            if (!LoyaltyClient.Enabled)
                return true;

            ClearLoyaltyAndGiftCards();

            if (LoyaltyClient.DeviceSettings.RequireCustomerOnTransaction)
            {
                if ((LoyaltyClient.CurrentCustomer == null) ||
                    (LoyaltyClient.CurrentCustomer.Uid == Guid.Empty))
                {
                    ShowFindCustomer();

                    // Re-checks after the dialog, because the dialog is the only chance to attach
                    // a customer here. A customer with an empty Uid counts as none.
                    if ((LoyaltyClient.CurrentCustomer != null) &&
                        (LoyaltyClient.CurrentCustomer.Uid != Guid.Empty))
                        return true;

                    RMSHelpers.DisplayMessageBox(
                        ShortConnectorTitle,
                        "A Customer is required on the transaction to tender.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation);

                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Gives a repeated tender attempt a clean start. Any loyalty or gift-card tender line
        /// found is reset, the stored loyalty amount becomes 0, and the gift-card transaction list
        /// is replaced with an empty one. Without this, CheckTenders would add to amounts and card
        /// transactions left from the previous attempt.
        /// </summary>
        void ClearLoyaltyAndGiftCards()
        {
            POSTender loyaltyTender = FindTenderInTransaction(LoyaltyClient.DeviceSettings.LoyaltyTenderName);
            if (loyaltyTender != null)
            {
                loyaltyTender.Reset();
                POSTransInfo.Current.LoyaltyTenderAmount = 0M;
            }

            POSTender giftCardTender = FindTenderInTransaction(LoyaltyClient.DeviceSettings.GiftCardTenderName);
            if (giftCardTender != null)
            {
                giftCardTender.Reset();
                POSTransInfo.Current.GiftCardTransactionList = new List<TenderTransaction>();
            }
        }

        bool Tender()
        {
            // Start time for LogProcessTime, which is logged only when ExecuteHook returns without
            // throwing.
            var start = DateTime.Now;
            // When loyalty is disabled or offline, the tender proceeds with none of the loyalty
            // checks below.
            if (!LoyaltyClient.EnabledAndOnline)
            {
                return true;
            }
                
            if (LoyaltyClient.BypassCurrentTransaction)
            {
                //if customer required make sure one is attached
                if (!CheckRequiredCustomer())
                {
                    RMSHelpers.DisplayMessageBox(
                        ShortConnectorTitle,
                        "Unable to tender transaction - A Customer is required on the Transaction.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Hand);
                    return false;
                }

                //if it is a shipping order new enable loyalty calc so shipping and shipping hold is shown
                if (IsShippingOrder())
                {
                    LoyaltyClient.CancelBypass();
                }
            }
            
            //Void transaction clear shipping
            if (Session.Transaction.RecallType == POSTransaction.RecallTypes.Void)
            {
                BaseHook.InitializeTransInfo(false);
            }

            // Runs before cart calculation so the internal loyalty and gift tender lines are
            // hidden and reset, or flagged on a voided recall, before anything reads them.
            PrepareInternalTenders();

            //check db version
            if (RMSHelpers.CheckForInvalidDbVersion())
            {
                // An invalid database version lets the tender go ahead but skips every remaining
                // loyalty check.
                return true;
            }

            // Stays 0 when no calculated cart is returned, which the shipping check below treats
            // as "no recipient given".
            int validShipments = 0;
            
            //check transaction
            CalculatedCart calc = CalculateCart(CalculateCartAsync);
            if (calc != null)
            {
                // Counts only shipments that have a recipient. For example, three shipments of
                // which one lacks a recipient give validShipments = 2.
                validShipments = calc.Cart.Shipments.Where(c => c.Recipient != null).ToList().Count;
            }

            DisplayAlerts(calc.LoyaltySummary.Alerts);
            // Blocks a shipping order that has no shipment with a recipient. Return mode and the
            // closed-store package type are exempt. For example, a normal sale with a shipping
            // entry but no recipient shows the message and returns false.
            if (IsShippingOrder() && !ReturnMode && validShipments == 0 && BaseHook.GetTransInfo().PackageType != OrderPackage.PackageType.ClosedStore)
            {
                RMSHelpers.DisplayMessageBox(
                    ShortConnectorTitle,
                    "Unable to tender transaction - shipping entry was found, but the shipping information was not provided.",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation);
                return false;
            }

            if (BaseHook.GetTransInfo().TransReturn != null)
            {
                // Validates a return carried on the transaction info. The MultiStoreReturn object
                // is disposed as soon as validation ends, and a failed validation stops the
                // tender.
                using (MultiStoreReturn msr = new MultiStoreReturn(LoyaltyClient, Session))
                {
                    if (!msr.ValidateReturn())
                    {
                        return false;
                    }
                }
            }
            
            //no Calculated cart - check for basic customer
            if (LoyaltyClient.CurrentCustomer == null && Session.Transaction.Customer.Id != 0)
            {
                // Reached when the POS transaction has a customer (Id not 0) but no loyalty
                // customer is selected. The POS account number is used to look one up.
                var resolution = ResolveCustomer(Session.Transaction.Customer.AccountNumber);
                // Resolved sets the loyalty customer and records the POS customer id. Cancelled
                // stops the tender. Any other status only shows the resolution message, and the
                // tender continues without a loyalty customer.
                switch (resolution.Status)
                {
                    case CustomerResolution.ResolutionStatus.Resolved:
                        LoyaltyClient.SetCurrentCustomer(resolution.Customer);
                        BaseHook.GetTransInfo().RMSCustomerId = Session.Transaction.Customer.Id;
                        break;
                    case CustomerResolution.ResolutionStatus.Cancelled:
                        return false;
                    default:
                        RMSHelpers.DisplayMessageBox(
                            ShortConnectorTitle, resolution.Message,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation);
                        break;
                }
            };

            // Call ExecuteHook() to process loyalty transaction.
            try
            {
                var result = ExecuteHook(validShipments);
                LogProcessTime("tenderHook", start);
                return result;
            }
            catch (Exception ex)
            {
                // Failures inside the check chain are logged with this class name as well as
                // shown, and the tender is refused.
                Logger.LogErrorEx(ex, nameof(TenderHook));

                RMSHelpers.DisplayMessageBox(
                    ShortConnectorTitle,
                    "An error has occured while tendering this sale.  Please try again.  If this problem persists, contact technical support for assistance",
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
        }

        /// <summary>
        /// Order matters. Customer checks and transaction checks come first. An empty transaction
        /// then only runs flagged tenders. The loyalty calculation comes before the return check,
        /// and the gift-card activation and tender dialogs come before cart approval, so the
        /// approval sees every tender applied. Transaction types other than Sales and WorkOrder
        /// skip all of it.
        /// </summary>
        bool ExecuteHook(int validShipments)
        {
            // Default behavior is that we just process as usual.
            if (Session.Transaction.TransactionType != POSTransaction.TransactionTypes.Sales &&
                Session.Transaction.TransactionType != POSTransaction.TransactionTypes.WorkOrder)
            {
                return true;
            }

            if (!ValidateCustomer())
                return false;

            if (!ValidateTransaction(validShipments))
                return false;

            // A transaction with no entries runs only the loyalty or gift tender dialogs, and only
            // when PrepareInternalTenders flagged them, for example on a voided recall.
            if (Session.Transaction.Entries.Count == 0)
            {
                if (BaseHook.GetTransInfo().GiftCardTender || BaseHook.GetTransInfo().LoyaltyTender)
                {
                    if (!CheckTenders(LoyaltyClient.CurrentCustomer))
                        return false;
                }
                return true;
            }

            // Offline or bypassed transactions still get the customer and transaction checks above
            // but nothing after this point.
            if (!LoyaltyClient.EnabledAndOnline || LoyaltyClient.BypassCurrentTransaction)
            {
                return true;
            }

            if (!ProcessLoyaltyCalc())
                return false;

            if (ReturnMode)
            {
                if (!CheckReturn())
                    return false;
            }

            // Repeated after the loyalty calculation and return check. If the client is now
            // offline or bypassed, the gift-card and tender steps are skipped.
            if (!LoyaltyClient.EnabledAndOnline || LoyaltyClient.BypassCurrentTransaction)
            {
                return true;
            }

            // Work orders stop before gift-card handling, tender dialogs and cart approval.
            if (IsWorkOrder)
            {
                return true;
            }

            // The list is cleared only when gift cards are disabled, so activation and increment
            // dialogs run against a list that keeps earlier gift entries while gifts are enabled.
            ClearGiftCardTransactions();
            if (!CheckGiftCardSales())
                return false;

            if (!CheckTenders(LoyaltyClient.CurrentCustomer))
                return false;

            // Without automatic calculation the cart is never sent for approval, and _cartApproval
            // is not updated.
            if (LoyaltyClient.DeviceSettings.DisableAutoCalc)
                return true;       

            // Each approval command gets a fresh Uid but always targets the loyalty client's
            // current cart.
            _cartApproval = ApproveCart(new ApproveCartCommand
            {
                Uid = Guid.NewGuid(),
                CartUid = LoyaltyClient.CurrentCartUid
            });

            // A null approval counts as rejected.
            if (!(_cartApproval?.Approved ?? false))
                return false;

            return true;
        }

        /// <summary>
        /// Both checks must pass. The birthdate check can open a dialog, so it runs only after the
        /// required-customer check.
        /// </summary>
        private bool ValidateCustomer()
        {
            if (!CheckRequiredCustomer())
                return false;

            if (!CheckBirthdate())
                return false;

            return true;
        }

        private bool CheckRequiredCustomer()
        {
            if (!LoyaltyClient.DeviceSettings.RequireCustomerOnTransaction)
                return true;

            if (LoyaltyClient.CurrentCustomer != null)
                return true;

            CheckForOfflineTag();

            return true;
        }

        /// <summary>
        /// True only when loyalty is offline or bypassed and the transaction info holds a non-blank
        /// loyalty reference number.
        /// </summary>
        private bool CheckForOfflineTag()
        {
            return (!LoyaltyClient.EnabledAndOnline || LoyaltyClient.BypassCurrentTransaction) &&
                   !string.IsNullOrWhiteSpace(BaseHook.GetTransInfo().LoyaltyReferenceNumber);
        }

        /// <summary>
        /// Reads the device setting. ProcessLoyaltyCalc uses it to skip the calculation.
        /// </summary>
        bool DisableAutoLoyaltyCalc()
        {
            return LoyaltyClient.DeviceSettings.DisableAutoCalc;
        }

        /// <summary>
        /// With a POS customer and a loyalty customer, the local customer record must exist, must
        /// not be linked to a different loyalty customer, and a shipping order needs automatic
        /// calculation. Without a POS customer, the loyalty customer and shipping address and price
        /// are cleared, so no loyalty customer or shipping carries into a sale that has no POS
        /// customer.
        /// </summary>
        bool ValidateTransaction(int validShipments)
        {
            if (Session.Transaction.Customer.Id != 0)
            {
                // A POS customer with no loyalty customer selected is accepted as it is.
                if (LoyaltyClient.CurrentCustomer == null)
                    return true;

                // Looks the POS customer up in the local entity store by the POS customer id. A
                // missing record stops the tender.
                RMSCustomer customer = EntityContext<RMSCustomer>.LoadByLocalId(Session.Transaction.Customer.Id);
                if (customer == null)
                {
                    RMSHelpers.DisplayMessageBox(
                        ShortConnectorTitle,
                        "Unable to tender transaction - customer is not available locally.  Set the customer using the POS Connector for RMS.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation);
                    return false;
                }

                // A LorlaVelId of 0 means the local customer is not linked, so no mismatch is
                // reported.
                if (customer.LorlaVelId != 0 &&
                    customer.LorlaVelId != LoyaltyClient.CurrentCustomer.Id)
                {
                    RMSHelpers.DisplayMessageBox(
                        ShortConnectorTitle,
                        "Unable to tender transaction - customer set on the transaction is different than the selected lorlaVel customer.  Set the customer using the POS Connector for RMS.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation);
                    return false;
                }

                if (IsShippingOrder())
                {
                    //auto loyalty calc must be on to tender a shipping order
                    if (LoyaltyClient.DeviceSettings.DisableAutoCalc)
                    {
                        RMSHelpers.DisplayMessageBox(
                            ShortConnectorTitle,
                            "Unable to tender transaction - shipping is not supported if automatic loyalty calculation is disabled.",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation);
                        return false;
                    }
                }
            }
            else
            {
                LoyaltyClient.ClearCustomer();
                BaseHook.GetTransInfo().ShippingAddress = null;
                BaseHook.GetTransInfo().ShippingPrice = null;
            }

            return true;
        }

        bool CheckReturn()
        {
            return true;
        }

        /// <summary>
        /// Runs the loyalty calculation only for Sales or WorkOrder transactions that have entries,
        /// automatic calculation and no bypass. Every other case returns true. An exception becomes
        /// a prompt, so the cashier can still tender after a calculation failure.
        /// </summary>
        bool ProcessLoyaltyCalc()
        {
            try
            {
                // Default behavior is that we just process as usual.
                //if the transaction isn't a sales transaction (like on account) or has only a basic customer, don't bother looking up loyalty info
                if (Session.Transaction.TransactionType != POSTransaction.TransactionTypes.Sales &&
                    Session.Transaction.TransactionType != POSTransaction.TransactionTypes.WorkOrder)
                {
                    Logger.LogTrace(string.Format("TenderHook.ProcessDiscounts - Skip processing on everything but Sales Transactions (transaction type = {0})", Session.Transaction.TransactionType));
                    return (true);
                }

                if (Session.Transaction.Entries.Count == 0)
                {
                    return (true);
                }

                if (DisableAutoLoyaltyCalc())
                {
                    return (true);
                }

                if (LoyaltyClient.BypassCurrentTransaction)
                {
                    return (true);
                }

                Logger.LogTrace(string.Format("TenderHook.ProcessDiscounts - Found sales transaction (transaction type = {0})", Session.Transaction.TransactionType));
                return ProcessLoyalty(true);
            }
            catch (Exception ex)
            {
                var text =
                    "A critical error has occured: " + ex.Message + Environment.NewLine +
                    Environment.NewLine +
                    "Contine to tender this sale?";

                // Only a No answer stops the tender. Yes falls through to the final return true.
                if (DialogResult.No == RMSHelpers.DisplayMessageBox(FullConnectorTitle,
                    text,
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question))
                {
                    return (false);
                }
            }
            return (true);
        }

        /// <summary>
        /// Applies only to Sales transactions with a selected customer. When the device requires a
        /// birthdate and the customer has none, BirthDateForm is shown, and only Cancel stops the
        /// tender.
        /// </summary>
        bool CheckBirthdate()
        {
            if (LoyaltyClient.CurrentCustomer == null)
                return true;

            if (Session.Transaction.TransactionType != POSTransaction.TransactionTypes.Sales)
                return true;

            if (LoyaltyClient.DeviceSettings.RequireBirthDate)
            {
                if (!LoyaltyClient.CurrentCustomer.BirthDate.HasValue)
                {
                    using (var f = new BirthDateForm(LoyaltyClient))
                    {
                        if (DialogResult.Cancel == RMSHelpers.DisplayDialog(f))
                            return false;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Handles up to two tender kinds in turn: the loyalty tender, when flagged or on a voided
        /// shipping order, then the gift-card tender when flagged. Each sets its total on the
        /// matching POS tender line. minGiftAmount stays 0, so gift dialogs offer the whole
        /// remaining amount due.
        /// </summary>
        bool CheckTenders(Customer customer)
        {
            if (Session.Transaction.TransactionType != POSTransaction.TransactionTypes.Sales)
                return true;

            Decimal minGiftAmount = 0.0M;

            if (POSTransInfo.Current.LoyaltyTender || (Session.Transaction.RecallType == POSTransaction.RecallTypes.Void && IsShippingOrder()))
            {
                //customer required
                if (LoyaltyClient.CurrentCustomer == null)
                {
                    RMSHelpers.DisplayMessageBox(
                        ShortConnectorTitle,
                        "lorlaVel Loyalty Tender requires the selection of an lorlaVel customer.  Select a customer using the Find Customer button or turn off the Loyalty Tender for this transaction.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Hand
                        );
                    RMSHelpers.SetFocusToRMS();
                    return false;
                }

                if (IsShippingOrder() && Session.Transaction.RecallType == POSTransaction.RecallTypes.Void)
                {
                    // On a voided shipping order, the loyalty amount is the net of the existing
                    // loyalty tender line. For example, AmountIn 0 and AmountOut 15 give -15, and
                    // the message reports $15.00 (in the current culture's currency format)
                    // returned in loyalty dollars.
                    POSTransInfo.Current.LoyaltyTenderAmount = GetVoidedOrderLoyaltyAmount();

                    if (POSTransInfo.Current.LoyaltyTenderAmount != 0)
                    {
                        RMSHelpers.DisplayMessageBox(
                        ShortConnectorTitle,
                        String.Format("This transaction will cancel the shipping order and return {0:C} in loyalty dollars.",
                            -POSTransInfo.Current.LoyaltyTenderAmount),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation
                        );
                    }
                }
                else
                {
                    // The parameter can be null even when a current customer exists. The message
                    // then uses the current customer's code.
                    if (customer == null)
                    {
                        System.Windows.Forms.MessageBox.Show("Unable to find customer in lorlaVel. CustomerCode" + LoyaltyClient.CurrentCustomer.Code + ".", "lorlaVel - TenderHook Processing", MessageBoxButtons.OK);
                        return (false);
                    }

                    using (var frm = new GiftForm(LoyaltyClient))
                    {
                        // Adds the stored loyalty amount back onto the amount due to get the full
                        // amount loyalty may cover.
                        var tenderAmount = Session.Transaction.TotalDue + POSTransInfo.Current.LoyaltyTenderAmount;
                        // A null customer balance is treated as 0.
                        var availableBalance = customer?.CurrentLoyaltyCurrency ?? 0.0M;

                        // A negative balance blocks the loyalty tender entirely, rather than being
                        // capped to zero.
                        if (availableBalance < 0)
                        {
                            MessageBox.Show($@"Customer has a negetive loyalty balance and cannot be used for a Loyalty Tender. Balance:{availableBalance}", "lorlaVel - TenderHook Processing", MessageBoxButtons.OK);
                            return false;
                        }

                        // Proposes the smaller of the amount due and the balance. For example, 50
                        // due with a balance of 30 proposes 30, and a balance of 70 proposes 50.
                        var tender = Math.Min(tenderAmount, availableBalance);

                        frm.Cashier = Session.Cashier;
                        // Any of return mode, a Return or Void recall, or a negative amount due
                        // makes the dialog run as a return.
                        var isReturn = Session.Transaction.ReturnMode ||
                                    Session.Transaction.RecallType == POSTransaction.RecallTypes.Return ||
                                    Session.Transaction.RecallType == POSTransaction.RecallTypes.Void ||
                                    Session.Transaction.TotalDue < 0;

                        frm.IsReturn = isReturn;
                        frm.CardAmount = tender;
                        frm.Operation = GiftForm.Operations.Loyalty;
                        frm.LoyaltyCardNumber = !string.IsNullOrWhiteSpace(customer.LoyaltyCardNumber) ? customer.LoyaltyCardNumber : customer.FirstName + "'s Loyalty";
                        frm.LoyaltyCardNumber = customer.FirstName + "'s Loyalty";
                        // The dialog's maximum is the full balance, while the proposed amount is
                        // already capped at the amount due.
                        frm.CardMax = availableBalance;

                        var mapper = DBEntityMapper.GetMapper<RMSTender>();
                        // The loyalty tender line must be on the transaction so its RMS tender
                        // record, and that record's code, can be loaded. Without the line the
                        // tender stops.
                        POSTender posTender = FindTenderInTransaction(LoyaltyClient.DeviceSettings.LoyaltyTenderName);
                        if (posTender == null)
                        {
                            System.Windows.Forms.MessageBox.Show("Unable to find a RMS TenderType with a Description of \"" + LoyaltyClient.DeviceSettings.LoyaltyTenderName + "\". Please add one and try again.", "lorlaVel - TenderHook Processing", MessageBoxButtons.OK);
                            return (false);
                        }

                        RMSTender tender2 = (RMSTender)mapper.Load(posTender.TenderId);
                        frm.LoyaltyTenderCode = tender2.Code;

                        // OK stores the amount the cashier chose and records a loyalty redeem
                        // transaction under the tender's code. Any other result stops the tender.
                        if (RMSHelpers.DisplayDialog(frm) == DialogResult.OK)
                        {
                            POSTransInfo.Current.LoyaltyTenderAmount = frm.CardAmount;
                            POSTransInfo.Current.GiftCardTransactionList.Add(
                                new TenderTransaction(TenderTransactionType.LoyaltyInquire, TenderActions.Redeem, tender2.Code, string.Empty, false, frm.CardAmount));
                        }
                        else
                        {
                            return (false);
                        }
                    }
                }

                // Applies the final loyalty amount, from either the void path or the dialog, to
                // the loyalty tender line with an empty card number.
                SetTenderAmount(
                    LoyaltyClient.DeviceSettings.LoyaltyTenderName, 
                    POSTransInfo.Current.LoyaltyTenderAmount, 
                    "");
            }

            // One dialog per gift card until the cashier stops asking for more cards. Each dialog
            // offers what is still uncovered. For example, with 100 due and a first card of 40,
            // the second dialog offers 60. Cancel on any card stops the tender, but cards already
            // entered stay in the transaction list.
            if (POSTransInfo.Current.GiftCardTender)
            {
                Decimal processedSoFar = 0M;
                string cardNumber = "";
                while (true)
                {
                    using (var frm = new GiftForm(LoyaltyClient))
                    {
                        frm.Cashier = Session.Cashier;
                        frm.IsReturn = Session.Transaction.ReturnMode || Session.Transaction.RecallType == POSTransaction.RecallTypes.Return || Session.Transaction.RecallType == POSTransaction.RecallTypes.Void || Session.Transaction.TotalDue < 0;
                        frm.CardMax = Math.Abs(Session.Transaction.TotalDue) - minGiftAmount - processedSoFar;
                        frm.CardAmount = Math.Abs(Session.Transaction.TotalDue) - minGiftAmount - processedSoFar;
                        frm.Operation = GiftForm.Operations.GiftCard;
                        if (RMSHelpers.DisplayDialog(frm) == DialogResult.OK)
                        {
                            // Only the last card's number is kept, and it is passed to the tender
                            // line with the combined amount.
                            cardNumber = frm.Trans.Number;
                            BaseHook.GetTransInfo().GiftCardTransactionList.Add(frm.Trans);
                            processedSoFar += frm.CardAmount;
                            if (!frm.ProcessMoreCards)
                            {
                                break;
                            }
                        }
                        else
                        {
                            return (false);
                        }
                    }
                }

                // The same return conditions as the dialogs make the combined amount negative. For
                // example, cards of 20 and 30 on a refund set -50.
                if (Session.Transaction.ReturnMode || Session.Transaction.RecallType == POSTransaction.RecallTypes.Return || Session.Transaction.RecallType == POSTransaction.RecallTypes.Void || Session.Transaction.TotalDue < 0)
                {
                    SetTenderAmount(LoyaltyClient.DeviceSettings.GiftCardTenderName, -processedSoFar, cardNumber);
                }
                else
                {
                    SetTenderAmount(LoyaltyClient.DeviceSettings.GiftCardTenderName, processedSoFar, cardNumber);
                }
            }

            return true;
        }

        /// <summary>
        /// Net loyalty amount on the loyalty tender line, AmountIn minus AmountOut, or 0 when the
        /// line is absent.
        /// </summary>
        private decimal GetVoidedOrderLoyaltyAmount()
        {
            POSTender posTender = FindTenderInTransaction(LoyaltyClient.DeviceSettings.LoyaltyTenderName);
            if (posTender == null)
                return 0;

            return Convert.ToDecimal(posTender.AmountIn) - Convert.ToDecimal(posTender.AmountOut);
        }

        /// <summary>
        /// With gifts enabled on a Sales transaction, each entry whose lookup code marks a
        /// gift-card activation or value increment opens dialogs, and each confirmed dialog adds
        /// its card transaction to the shared list. Cancel on any dialog stops the tender, and
        /// entries already added stay in the list.
        /// </summary>
        bool CheckGiftCardSales()
        {
            if (!LoyaltyClient.DeviceSettings.GiftEnabled)
                return true;

            if (Session.Transaction.TransactionType != POSTransaction.TransactionTypes.Sales)
                return true;

            POSTransInfo current = BaseHook.GetTransInfo();

            foreach (POSTransactionEntry entry in Session.Transaction.Entries)
            {
                // An entry is an activation if its code starts with the activate prefix, unless
                // the increment prefix is longer and the code starts with it too. This lets the
                // increment prefix extend the activate prefix without an increment line counting
                // as an activation.
                if ((entry.Item.LookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardActivateLookupCode, StringComparison.InvariantCultureIgnoreCase)) &&
                   !((LoyaltyClient.DeviceSettings.GiftCardIncrementLookupCode.Length > LoyaltyClient.DeviceSettings.GiftCardActivateLookupCode.Length) &&
                     entry.Item.LookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardIncrementLookupCode, StringComparison.InvariantCultureIgnoreCase)))
                {
                    // One activation dialog per unit of the absolute quantity, truncated to an
                    // integer. For example, quantity -2 opens two dialogs and 1.5 opens one.
                    for (int i = 1; i <= (int)Math.Abs(entry.QuantityPurchased); i++)
                    {
                        using (var frm = new GiftForm(LoyaltyClient))
                        {
                            frm.Cashier = Session.Cashier;
                            frm.CardMax = entry.Price;
                            frm.CardAmount = entry.Price;
                            frm.IsReturn = Session.Transaction.ReturnMode ||
                                           Session.Transaction.RecallType == POSTransaction.RecallTypes.Return ||
                                           Session.Transaction.RecallType == POSTransaction.RecallTypes.Void;
                            frm.Operation = GiftForm.Operations.ActivateCard;
                            // Configure is called after the amount, return flag and operation are
                            // set, so it sees the final values.
                            frm.Configure();
                            if (RMSHelpers.DisplayDialog(frm) == DialogResult.OK)
                            {
                                current.GiftCardTransactionList.Add(frm.Trans);
                            }
                            else
                            {
                                return (false);
                            }
                        }
                    }
                }
                else
                {
                    // Reached for every code that is not an activation, including codes that match
                    // both prefixes when the increment prefix is the longer one.
                    if ((entry.Item.LookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardIncrementLookupCode)))
                    {
                        for (int i = 1; i < Math.Abs(entry.QuantityPurchased); i++)
                        {
                            using (var frm = new GiftForm(LoyaltyClient))
                            {
                                frm.Cashier = Session.Cashier;
                                frm.CardMax = entry.Price;
                                frm.CardAmount = entry.Price;
                                frm.IsReturn = Session.Transaction.ReturnMode ||
                                               Session.Transaction.RecallType == POSTransaction.RecallTypes.Return ||
                                               Session.Transaction.RecallType == POSTransaction.RecallTypes.Void;
                                frm.Operation = GiftForm.Operations.IncrementCardValue;
                                frm.Configure();
                                if (RMSHelpers.DisplayDialog(frm) == DialogResult.OK)
                                {
                                    BaseHook.GetTransInfo().GiftCardTransactionList.Add(frm.Trans);
                                }
                                else
                                {
                                    return (false);
                                }
                            }
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// The list is emptied only when gift cards are disabled, which drops gift entries carried
        /// on the transaction info.
        /// </summary>
        void ClearGiftCardTransactions()
        {
            if (!LoyaltyClient.DeviceSettings.GiftEnabled)
            {
                BaseHook.GetTransInfo().GiftCardTransactionList.Clear();
            }
        }

        /// <summary>
        /// Hides the internal loyalty tender line and, when gifts are enabled, the gift-card tender
        /// line, matching descriptions without regard to case. On a voided recall a line with a
        /// nonzero AmountOut keeps its amounts and sets the matching tender flag. Every other
        /// matching line is reset. For example, a void whose loyalty line paid out 15 sets
        /// LoyaltyTender, which later drives CheckTenders.
        /// </summary>
        void PrepareInternalTenders()
        {
            String loyaltyTenderName = LoyaltyClient.DeviceSettings.LoyaltyTenderName;
            String giftCardTenderName = LoyaltyClient.DeviceSettings.GiftCardTenderName;

            foreach (POSTender tender in Session.Transaction.Tenders)
            {
                if (String.Equals(tender.Description, loyaltyTenderName, StringComparison.InvariantCultureIgnoreCase))
                {
                    if (Session.Transaction.RecallType == POSTransaction.RecallTypes.Void &&
                        tender.AmountOut != 0)
                    {
                        BaseHook.GetTransInfo().LoyaltyTender = true;
                    }
                    else
                    {
                        tender.Reset();
                    }

                    tender.Display = false;
                }
                else if ((LoyaltyClient.DeviceSettings.GiftEnabled) &&
                        (String.Equals(tender.Description, giftCardTenderName, StringComparison.InvariantCultureIgnoreCase)))
                {
                    if (Session.Transaction.RecallType == POSTransaction.RecallTypes.Void &&
                        tender.AmountOut != 0)
                    {
                        BaseHook.GetTransInfo().GiftCardTender = true;
                    }
                    else
                    {
                        tender.Reset();
                    }

                    tender.Display = false;
                }
            }
        }

        /// <summary>
        /// Setting 0 never asks. Setting 2 with a known email stores that email without asking.
        /// Otherwise a dialog opens: Yes stores the edited email, No stores an empty email, and any
        /// other result returns false. Other setting values, or 2 without an email, always show the
        /// dialog.
        /// </summary>
        bool PromptForRecieptEmail()
        {
            if (NeverSendDigitalReceipts())
            {
                return true;
            }

            if (AutomaticallySendDigitalReceipt(GetCustomerEmailForReceipt()))
            {
                BaseHook.GetTransInfo().ReceiptEmail = GetCustomerEmailForReceipt();
                return true;
            }

            using (var f = new DigitalReceiptEmail())
            {
                f.ReceiptEmail = GetCustomerEmailForReceipt();
                var dialogResult = RMSHelpers.DisplayDialog(f);
                if (dialogResult == DialogResult.Yes)
                {
                    BaseHook.GetTransInfo().ReceiptEmail = f.ReceiptEmail;
                    return true;
                }
                if (dialogResult == DialogResult.No)
                {
                    BaseHook.GetTransInfo().ReceiptEmail = "";
                    return true;
                }
                return false;
            }
        }

        bool NeverSendDigitalReceipts()
        {
            return LoyaltyClient.DeviceSettings.SendDigitalReceipts == 0;
        }

        bool AutomaticallySendDigitalReceipt(string email)
        {
            if (string.IsNullOrEmpty(email)) return false;
            return LoyaltyClient.DeviceSettings.SendDigitalReceipts == 2;
        }

        /// <summary>
        /// An email already stored on the transaction info takes precedence over the customer's.
        /// Null is returned when neither exists.
        /// </summary>
        string GetCustomerEmailForReceipt()
        {
            POSTransInfo current = BaseHook.GetTransInfo();
            if (!string.IsNullOrEmpty(current.ReceiptEmail))
            {
                return current.ReceiptEmail;
            }

            if (LoyaltyClient.CurrentCustomer == null) return null;
            return LoyaltyClient.CurrentCustomer.EmailAddress;
        }
    }

    /// <summary>
    /// Plain data holder for one transaction line. PriceSource and TagAlongParentKey have private
    /// setters, so only the five-argument constructor can give them values.
    /// </summary>
    public class TrxMergeLine
    {
        public string LookupCode { get; set; }
        public string ExternalKey { get; set; }
        public string ParentKey { get; set; }
        public POSTransactionEntry.PriceSourceCode PriceSource { get; private set; }
        public decimal Quantity { get; set; }
        public string TagAlongParentKey { get; private set; }

        public int LineId { get; set; }
        public decimal Price { get; set; }
        public decimal FullPrice { get; set; }
        public decimal LineDiscount { get; set; }
        public decimal OrderDiscount { get; set; }
        public decimal ExtendedPrice { get; set; }
        public string DiscountReasonCode { get; set; }
        public string ReturnReasonCode { get; set; }
        public bool Used { get; set; }
        public bool Override { get; set; }

        public TrxMergeLine(string lookupCode,
            string externalKey,
            POSTransactionEntry.PriceSourceCode priceSource,
            decimal quantity,
            string tagAlongParentKey)
        {
            LookupCode = lookupCode;
            ExternalKey = externalKey;
            PriceSource = priceSource;
            Quantity = quantity;
            TagAlongParentKey = tagAlongParentKey;
        }

        /// <summary>
        /// Leaves every property at its default. PriceSource and TagAlongParentKey cannot be set
        /// afterwards from outside the class.
        /// </summary>
        public TrxMergeLine()
        {
        }
    }
}
