/*
 * Opens the gift card balance web form for the current cashier, but only if the disabled-hook,
 * database-version and gift-enabled checks all pass. Each check that stops the hook returns true,
 * and only a cancelled dialog returns false. Exceptions are shown to the cashier as a warning
 * instead of propagating.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    public class GiftCardBalanceHook : LoyaltyEngineHook
    {
        public GiftCardBalanceHook(object rmsSession) : base(CompositeRoot.Client, rmsSession) { }

        public bool Process()
        {
            try
            {
                if (CheckForDisabledHooks())
                    return true;
            
                if (RMSHelpers.CheckForInvalidDbVersion())
                    return true;
            
                if (!LoyaltyClient.DeviceSettings.GiftEnabled)
                {
                    RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "lorlaVel Gift processing is not enabled.", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    RMSHelpers.SetFocusToRMS();
                    return true;
                }

                // The form loads the POS/GiftCardBalance page and is given CalculateCartAsync as a
                // callback. The using block disposes the form on every exit, including the early
                // return on cancel.
                using (var form = URLForm.Factory(LoyaltyClient, "POS/GiftCardBalance", CalculateCartAsync))
                {
                    // Manager rights and cashier number are set before DisplayDialog, so they are
                    // in place when the form is shown.
                    form.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);
                    form.CashierCode = Session.Cashier.Number;
                    if (RMSHelpers.DisplayDialog(form) == DialogResult.Cancel)
                    {
                        RMSHelpers.SetFocusToRMS();
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                // The error ends in a warning box instead of escaping the hook, and control falls
                // through to the focus reset and return true below.
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Unable to get gift card balance. " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            RMSHelpers.SetFocusToRMS();
            return true;
        }
    }
}
