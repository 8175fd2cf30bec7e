/*
 * Builds an admin-only tab with two check boxes that control whether cashiers and managers may
 * look up coupons, mirroring CashierFindCoupons and ManagerFindCoupons on
 * RMSConnectorSettings.Current. CreatePage creates the controls that LoadPage fills and ProcessOK
 * reads back, so it must run first.
 */
using LorlaVel.POSConnector.Core;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.Configuration
{
  [ExtensionConfigPage("Coupons", RequireAdmin = true, ExposeToOtherExtensions = false)]
  public class CouponsTab
  {
    private IConfiguration _config;
    private TabPage _page;
    private CheckBox _cbCashierFind;
    private CheckBox _cbManagerFind;

    public CouponsTab(IConfiguration config)
    {
      _config = config;
    }

    /// <summary>
    /// Creates the page and both check boxes once and keeps them in fields. Layout runs a single
    /// time, after both boxes are added.
    /// </summary>
    public TabPage CreatePage()
    {
      _page = new TabPage();
      _page.SuspendLayout();

      _page.Text = "Coupons";
      _page.Location = new System.Drawing.Point(4, 23);
      _page.Padding = new System.Windows.Forms.Padding(3);
      _page.Size = new System.Drawing.Size(406, 212);
      _page.UseVisualStyleBackColor = true;
      _page.Name = "tabCoupons";

      _cbCashierFind = new CheckBox();
      _cbCashierFind.Location = new System.Drawing.Point(20, 19);
      _cbCashierFind.Name = "cbCashierFind";
      _cbCashierFind.Size = new System.Drawing.Size(250, 19);
      _cbCashierFind.TabIndex = 1;
      _cbCashierFind.TabStop = true;
      _cbCashierFind.Text = "Allow cashier to lookup coupons";
      _cbCashierFind.UseVisualStyleBackColor = true;

      _cbManagerFind = new CheckBox();
      _cbManagerFind.Location = new System.Drawing.Point(20, 42);
      _cbManagerFind.Name = "cbManagerFind";
      _cbManagerFind.Size = new System.Drawing.Size(250, 19);
      _cbManagerFind.TabIndex = 1;
      _cbManagerFind.TabStop = true;
      _cbManagerFind.Text = "Allow manager to lookup coupons";
      _cbManagerFind.UseVisualStyleBackColor = true;

      _page.Controls.Add(_cbCashierFind);
      _page.Controls.Add(_cbManagerFind);

      _page.ResumeLayout(false);
      _page.PerformLayout();

      return _page;
    }

    public void LoadPage()
    {
      _cbCashierFind.Checked = RMSConnectorSettings.Current.CashierFindCoupons;
      _cbManagerFind.Checked = RMSConnectorSettings.Current.ManagerFindCoupons;
    }

    /// <summary>
    /// Overwrites both coupon flags from the check boxes, adds the shared settings object to the
    /// list and always returns true.
    /// </summary>
    public bool ProcessOK(VSFramework.Configuration.SettingsList settings)
    {
      RMSConnectorSettings.Current.CashierFindCoupons = _cbCashierFind.Checked;
      RMSConnectorSettings.Current.ManagerFindCoupons = _cbManagerFind.Checked;
      settings.AddSettings(RMSConnectorSettings.Current);
      return true;
    }
  }
}
