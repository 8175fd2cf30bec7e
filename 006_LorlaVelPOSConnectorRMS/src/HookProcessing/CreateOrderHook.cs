/*
 * Opens the create-order web form, passing CalculateCartAsync as its delegate. On OK, the form's
 * calculated cart is written back to the RMS transaction through SetCalculatedCartToRMS. A
 * customer must be attached first; if none is, the cashier is told and the find-customer dialog
 * opens. Returns false only when still no customer is attached after that; every other path
 * returns true, including errors shown in a message box.
 */
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using System;
using LorlaVel.VSFramework.Logging;
using LorlaVel.POSConnector.Core.Configuration;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
  public class CreateOrderHook : LoyaltyEngineHook
  {
    public CreateOrderHook(object rmsSession) : base(CompositeRoot.Client, rmsSession)
    {

    }

    public bool Process()
    {
      try
      {
        if (CheckForDisabledHooks())
          return true;

        if (RMSHelpers.CheckForInvalidDbVersion())
          return true;

        using (var createOrder = URLForm.Factory(LoyaltyClient, "POS/CreateOrder", CalculateCartAsync))
        {
          if (LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
          {
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Please attach a customer in order to create an order.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            // The dialog's result is ignored and the customer is checked again instead, since
            // ShowFindCustomer can attach one even when its form is cancelled.
            ShowFindCustomer();
            if (LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
              return false;
          }

          createOrder.CashierCode = Session.Cashier.Number;
          createOrder.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);
          // Only an OK result writes the cart back; any other result leaves the RMS transaction
          // unchanged.
          if (RMSHelpers.DisplayDialog(createOrder) == DialogResult.OK)
          {
            SetCalculatedCartToRMS(createOrder.CalculatedCart);
            RMSHelpers.SetFocusToRMS();
          }
        }
      }
      catch (Exception exception)
      {
        RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Exception processing Create Order Hook: {exception.Message}", MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      RMSHelpers.SetFocusToRMS();

      return true;
    }
  }
}
