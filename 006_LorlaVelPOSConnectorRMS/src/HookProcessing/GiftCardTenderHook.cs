/*
 * Toggles the gift card tender flag in the current transaction info, after the same disabled-hook,
 * database-version and gift-enabled checks as the balance hook. Every path that reaches the end
 * returns true, including the error path.
 */
using System;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    public class GiftCardTenderHook : BaseHook
    {
        public GiftCardTenderHook(object rmsSession) : base(CompositeRoot.Client, rmsSession) { }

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

                // The flag is inverted rather than set, so each run flips it. False becomes true
                // on one press and goes back to false on the next.
                GetTransInfo().GiftCardTender = !GetTransInfo().GiftCardTender;
            }
            catch (Exception ex)
            {
                // A failure is shown as a warning and does not stop the focus reset below.
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Unable to get tender gift cards. " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            RMSHelpers.SetFocusToRMS();
            return true;
        }
    }
}
