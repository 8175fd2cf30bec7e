/*
 * Records a customer visit through the POS/RecordVisit web form, and needs a loyalty customer with
 * a non-empty Uid first. When the dialog returns OK, the cart the form calculated is written back
 * to RMS, the customer is attached to the transaction, and the hook returns false. Any other
 * dialog result, or an exception, ends with the focus reset and return true.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    public class RecordVisitHook : LoyaltyEngineHook
    {
        public RecordVisitHook(object rmsSession) : base(CompositeRoot.Client, rmsSession) { }

        public bool Process()
        {
            try
            {
                if (CheckForDisabledHooks())
                    return true;
            
                if (RMSHelpers.CheckForInvalidDbVersion())
                    return true;
            
                using (var form = URLForm.Factory(LoyaltyClient, "POS/RecordVisit", CalculateCartAsync))
                {
                    // Only the loyalty client's customer counts here. An RMS transaction customer
                    // alone does not satisfy the check.
                    if (LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
                    {
                        RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Please attach a customer in order to record a visit.", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        ShowFindCustomer();
                        
                        // If the search still leaves no usable customer, the hook returns false
                        // and the using block disposes the form without showing it.
                        if (LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
                            return false;
                    }

                    // Cashier code and manager flag are set before the dialog is displayed.
                    form.CashierCode = Session.Cashier.Number;
                    form.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);
                    if (RMSHelpers.DisplayDialog(form) == DialogResult.OK)
                    {
                        // The cart the form produced is applied to RMS first. After that the
                        // customer is mapped onto the transaction.
                        SetCalculatedCartToRMS(form.CalculatedCart);
                        // The customer is checked again here instead of relying on the check made
                        // before the dialog.
                        if (LoyaltyClient.CurrentCustomer != null && LoyaltyClient.CurrentCustomer.Uid != Guid.Empty)
                            CustomerMapping.SetCustomerToTransaction(Session, LoyaltyClient, LoyaltyClient.CurrentCustomer);

                        RMSHelpers.SetFocusToRMS();
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Exception processing Record Visit Hook: " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
            RMSHelpers.SetFocusToRMS();
            return true;
        }
    }
}
