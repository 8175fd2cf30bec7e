/*
 * Removes the attached customer after the cashier confirms. The customer is cleared on the loyalty
 * cart, then in the client, then on the RMS transaction, in that order. Process always returns
 * true, whether the cashier declines, no customer is attached, or an exception is reported.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using lorlaVel.Utilities;
using LorlaVel.VSFramework.Logging;
using LorlaVel.VSFramework.Entities;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
  public class ClearCustomerHook : LoyaltyEngineHook
  {
    public ClearCustomerHook(object rmsSession) : base(CompositeRoot.Client, rmsSession)
    {
    }

    public bool Process()
    {
      try
      {
        // A null customer or an empty Uid means nothing is attached, so no prompt appears and
        // nothing is cleared.
        if (LoyaltyClient.CurrentCustomer != null && LoyaltyClient.CurrentCustomer.Uid != Guid.Empty)
        {
          if (RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Are you sure you want to remove the customer?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.No)
          {
            RMSHelpers.SetFocusToRMS();
            return true;
          }

          // The service cart is cleared first. If that call throws, the local client and the RMS
          // transaction keep the customer.
          AsyncHelper.RunSync(() => LoyaltyClient.LoyaltyService.CartResource.ClearCustomerAsync(LoyaltyClient.CurrentCartUid));
          LoyaltyClient.ClearCustomer();
          Session.Transaction.ClearCustomer();
        }
      }
      catch (Exception exception)
      {
        RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Exception processing Clear Customer Hook: {exception.Message}", MessageBoxButtons.OK, MessageBoxIcon.Error);
      }

      RMSHelpers.SetFocusToRMS();

      return true;
    }
  }
}
