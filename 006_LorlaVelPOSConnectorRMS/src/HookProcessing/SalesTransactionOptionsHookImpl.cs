/*
 * Shows the sales transaction options dialog for sales transactions only; any other transaction
 * type returns true at once. Success returns true, while an exception shows a message and returns
 * false. The finally block returns focus to RMS in both cases.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.RMS.RMSWrappers;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    public class SalesTransactionOptionsHookImpl : BaseHook
    {
        public SalesTransactionOptionsHookImpl(object rmsSession) : base(CompositeRoot.Client, rmsSession) { }

        public bool Process()
        {
            if (Session.Transaction.TransactionType != POSTransaction.TransactionTypes.Sales)
                return true;

            try
            {
                // The dialog receives the loyalty client through its constructor and the session
                // through an initializer. Its result is ignored, so any dialog outcome returns
                // true.
                RMSHelpers.DisplayDialog(new SalesTransactionOptions(LoyaltyClient) { Session = Session });
                return true;

            }
            catch (Exception ex)
            {
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Unable to set options. " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }
            finally
            {
                RMSHelpers.SetFocusToRMS();
            }
        }
    }
}
