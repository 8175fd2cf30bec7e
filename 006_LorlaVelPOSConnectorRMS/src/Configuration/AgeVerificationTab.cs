/*
 * Builds an admin-only configuration tab with two check boxes that mirror the cashier and manager
 * age-verification flags on the shared RMSConnectorSettings.Current object. CreatePage must run
 * first because it creates the controls that LoadPage fills from the settings and ProcessOK reads
 * back; calling either of those before it would reach null fields. ProcessOK copies both check
 * states into the shared settings object and adds that object to the framework's settings list.
 */
using LorlaVel.POSConnector.Core;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.Configuration
{
  [ExtensionConfigPage("AgeVerification", RequireAdmin = true, ExposeToOtherExtensions = false)]
  public class AgeVerificationTab
  {
    private IConfiguration _config;
    private TabPage _page;
    private CheckBox _cbAllowCashierVerify;
    private CheckBox _cbAllowManagerVerify;

    public AgeVerificationTab(IConfiguration config)
    {
      _config = config;
    }

    /// <summary>
    /// Builds the page once and keeps it and its check boxes in fields. Layout is suspended while
    /// the controls are added, so a single layout pass runs at the end.
    /// </summary>
    public TabPage CreatePage()
    {
      _page = new TabPage();
      _page.SuspendLayout();

      _page.Text = "Age Verification";
      _page.Location = new System.Drawing.Point(4, 23);
      _page.Padding = new System.Windows.Forms.Padding(3);
      _page.Size = new System.Drawing.Size(406, 212);
      _page.UseVisualStyleBackColor = true;
      _page.Name = "Age Verification";

      _cbAllowCashierVerify = new CheckBox();
      _cbAllowCashierVerify.Location = new System.Drawing.Point(30, 45);
      _cbAllowCashierVerify.Text = "Allow Cashier To Verify";
      // AutoSize is set below, so this width is replaced by the size the caption needs.
      _cbAllowCashierVerify.Size = new System.Drawing.Size(50, 14);
      _cbAllowCashierVerify.TabIndex = 2;
      _cbAllowCashierVerify.Name = "cbAllowCashierVerify";
      _cbAllowCashierVerify.AutoSize = true;
      _page.Controls.Add(this._cbAllowCashierVerify);

      _cbAllowManagerVerify = new CheckBox();
      _cbAllowManagerVerify.Location = new System.Drawing.Point(30, 65);
      _cbAllowManagerVerify.Text = "Allow Manager To Verify";
      _cbAllowManagerVerify.Size = new System.Drawing.Size(27, 14);
      _cbAllowManagerVerify.TabIndex = 3;
      _cbAllowManagerVerify.Name = "cbAllowManagerVerify";
      _cbAllowManagerVerify.AutoSize = true;
      _page.Controls.Add(this._cbAllowManagerVerify);

      _page.ResumeLayout(false);
      _page.PerformLayout();

      return _page;
    }

    public void LoadPage()
    {
      _cbAllowCashierVerify.Checked = RMSConnectorSettings.Current.CashierCanVerifyAge;
      _cbAllowManagerVerify.Checked = RMSConnectorSettings.Current.ManagerCanVerifyAge;
    }

    /// <summary>
    /// Both flags are overwritten from the check boxes before the shared settings object is handed
    /// to the list, and the method always returns true.
    /// </summary>
    public bool ProcessOK(VSFramework.Configuration.SettingsList settings)
    {
      RMSConnectorSettings.Current.CashierCanVerifyAge = _cbAllowCashierVerify.Checked;
      RMSConnectorSettings.Current.ManagerCanVerifyAge = _cbAllowManagerVerify.Checked;
      settings.AddSettings(RMSConnectorSettings.Current);
      return true;
    }
  }
}
