using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
  /// <summary>
  /// Tells the cashier a loyalty call failed and offers to go on without lorlaVel: Yes fails the
  /// client over (to the local engine, or past loyalty for this sale).
  /// </summary>
  public static class BypassMessageBox
  {
    public static void Show(IWin32Window owner, ILoyaltyClient client, string message, Exception error)
    {
      var text = $"{message} {error?.Message}{Environment.NewLine}{Environment.NewLine}Continue this sale without lorlaVel?";
      if (MessageBox.Show(owner, text, HookProcessing.BaseHook.ShortConnectorTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
        client.FailOver();
    }
  }
}
