/*
 * Handles the apply-coupon hook. It skips work when hooks are disabled or the database version
 * check fails, and otherwise opens the coupon page in a dialog along with the cashier's number and
 * manager flag. When the dialog closes with OK, it writes the dialog's calculated cart back into
 * RMS. Focus goes back to RMS on every path that reaches the end or the OK branch.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.POSConnector.Core;
using lorlaVel.Connectors.LoyaltyEngine;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    /// <summary>
    /// Apply a coupon to a transaction
    /// </summary>
    public class ApplyCouponHook : LoyaltyEngineHook
    {
        public ApplyCouponHook(object rmsSession)
            : base(CompositeRoot.Client, rmsSession)
        { }


        /// <summary>
        /// Returns false only when the dialog closes with OK and the cart has been written back.
        /// Early exits, a cancelled dialog and any caught exception all return true.
        /// </summary>
        public bool Process()
        {
            try
            {
                if (CheckForDisabledHooks())
                {
                    return true;
                }

                if (RMSHelpers.CheckForInvalidDbVersion())
                {
                    return true;
                }

                // The dialog is disposed when this block ends, so CalculatedCart has to be read
                // inside it.
                using (URLForm dg = URLForm.Factory(LoyaltyClient, @"POS/ApplyCoupon", CalculateCartAsync))
                {
                    dg.CashierCode = Session.Cashier.Number;
                    dg.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);

                    if (RMSHelpers.DisplayDialog(dg) == DialogResult.OK)
                    {
                        DebugHelpers.DisplayMessageBox("Setting CalculatedCart to RMS in ApplyCouponHook.",
                            "lorlaVel POS Connector - Info Message", MessageBoxButtons.OK, MessageBoxIcon.Information, DialogResult.OK);

                        // The cart is written to RMS before focus is restored, so RMS reflects the
                        // coupon as soon as it regains focus.
                        SetCalculatedCartToRMS(dg.CalculatedCart);

                        RMSHelpers.SetFocusToRMS();

                        return false;
                    }
                }
            }
            catch (Exception x)
            {
                // Only the exception message is shown; execution then falls through to restore
                // focus and return true.
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Exception processing ApplyCoupon Hook: " + x.Message, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }

            RMSHelpers.SetFocusToRMS();
            return true;
        }
    }
}
