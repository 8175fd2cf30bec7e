/*
 * Toggles the loyalty tender flag on the current transaction, but only once a customer is known.
 * Otherwise the cashier is warned and sent to customer search.
 */
using System;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    public class LoyaltyTenderHook : LoyaltyEngineHook
    {
        public LoyaltyTenderHook(object rmsSession) : base(CompositeRoot.Client, rmsSession) { }

        public bool Process()
        {
            try
            {
                if (CheckForDisabledHooks())
                    return true;
            
                // Both tests must fail to block the toggle. An RMS transaction customer with a
                // non-zero Id lets the hook go on even when the loyalty client has no customer or
                // an empty Uid.
                if ((LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
                    && Session.Transaction.Customer.Id == 0)
                {
                    RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Loyalty tender is not available without selecting a lorlaVel customer.", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    ShowFindCustomer();
                    
                    // After the search only the loyalty client's customer is rechecked. If it is
                    // still missing or empty, the hook returns false without toggling.
                    if (LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
                        return false;
                }

                GetTransInfo().LoyaltyTender = !GetTransInfo().LoyaltyTender;
            }
            catch (Exception ex)
            {
                // The exception is reported with a stop icon and the hook still returns true.
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Exception processing Loyalty Tender Hook: " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
            return true;
        }
    }
}
