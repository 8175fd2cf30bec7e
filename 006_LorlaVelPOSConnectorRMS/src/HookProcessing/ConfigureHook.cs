/*
 * Opens the configuration form and tells it whether the cashier has manager rights. Returns false
 * when the form is cancelled and true otherwise, including after an exception, which is shown
 * rather than rethrown.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.VSFramework.Logging;
using LorlaVel.POSConnector.Core.Configuration;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
  public class ConfigureHook : BaseHook
  {
    public ConfigureHook(object rmsSession) : base(CompositeRoot.Client, rmsSession)
    {

    }

    public bool Process()
    {
      try
      {
        // Runs without CheckForDisabledHooks, so this form opens even while loyalty is offline or
        // disabled.
        using (var config = new ConfigurationForm(LoyaltyClient))
        {
          config.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);
          if (RMSHelpers.DisplayDialog(config) == DialogResult.Cancel)
          {
            RMSHelpers.SetFocusToRMS();
            return false;
          }
        }
      }
      catch (Exception exception)
      {
        RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Exception processing Configuration Hook: {exception.Message}", MessageBoxButtons.OK, MessageBoxIcon.Error);
      }

      RMSHelpers.SetFocusToRMS();
      return true;
    }
  }
}
