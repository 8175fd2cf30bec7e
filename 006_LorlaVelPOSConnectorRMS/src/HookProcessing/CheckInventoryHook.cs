/*
 * Shows the inventory lookup form for the current cashier and tells it whether the cashier has
 * manager rights. Process returns false only when that form is cancelled. Disabled loyalty, an
 * invalid database version, a normally closed form or an exception all return true, and exceptions
 * are shown in a message box rather than rethrown.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.VSFramework.Logging;
using LorlaVel.POSConnector.Core.Configuration;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
  public class CheckInventoryHook : BaseHook
  {
    public CheckInventoryHook(object rmsSession) : base(CompositeRoot.Client, rmsSession)
    {

    }
    public bool Process()
    {
      try
      {
        if (CheckForDisabledHooks())
          return true;

        // The database version is checked only after loyalty is known to be available.
        if (RMSHelpers.CheckForInvalidDbVersion())
          return true;

        using (var checkInventory = URLForm.Factory(LoyaltyClient, "POS/CheckInventory"))
        {
          checkInventory.CashierCode = Session.Cashier.Number;
          checkInventory.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);
          if (RMSHelpers.DisplayDialog(checkInventory) == DialogResult.Cancel)
          {
            RMSHelpers.SetFocusToRMS();
            return false;
          }
        }
      }
      catch (Exception exception)
      {
        RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Exception processing Check Inventory Hook: {exception.Message}", MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      RMSHelpers.SetFocusToRMS();
      return true;
    }
  }
}
