/*
 * Adds an admin-only configuration tab with two check boxes that let address validation be
 * bypassed by cashier or by manager override. CreatePage builds the controls and must run before
 * LoadPage or ProcessOK, because those two methods read the check box fields it fills. LoadPage
 * copies the two flags from the shared ConnectorSettings.Current into the boxes. ProcessOK writes
 * the box states back onto that same object and adds it to the settings list passed in.
 */
using System.Drawing;
using System.ServiceModel;

namespace LorlaVel.POSConnector.Core {
  /// <summary>
  /// Address Configuration Tab.
  /// </summary>
  [ExtensionConfigPage("AddressValidationConfig", RequireAdmin = true, ExposeToOtherExtensions = false)]
  public class AddressValidationConfig {

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="AddressValidationConfig"/> class.
    /// </summary>
    /// <param name="config">The config.</param>
    public AddressValidationConfig(IConfiguration config) {
      _config = config;
    }

    #endregion

    #region Page Creation Methods

    /// <summary>
    /// Pages the create.
    /// </summary>
    /// <returns></returns>
    public System.Windows.Forms.TabPage CreatePage() {
      _page = new System.Windows.Forms.TabPage();

      // Layout is held off while properties and child controls are set, then resumed and run once
      // at the end of the method.
      _page.SuspendLayout();

      _page.Text = "Address Validation";
      _page.Location = new System.Drawing.Point(4, 23);
      _page.Padding = new System.Windows.Forms.Padding(3);
      _page.Size = new System.Drawing.Size(406, 212);
      _page.UseVisualStyleBackColor = true;
      _page.Name = "AddressValidation";      

      _cbAllowCashierOverride = new System.Windows.Forms.CheckBox();
      _cbAllowCashierOverride.Location = new System.Drawing.Point(30, 45);
      _cbAllowCashierOverride.Text = "Allow Cashier Override";
      _cbAllowCashierOverride.Size = new System.Drawing.Size(50, 14);
      _cbAllowCashierOverride.TabIndex = 2;
      _cbAllowCashierOverride.Name = "cbAllowCashierOverride";
      // AutoSize is true, so the box sizes itself to fit its text and the Size set above does not
      // stand.
      _cbAllowCashierOverride.AutoSize = true;
      _page.Controls.Add(_cbAllowCashierOverride);

      _cbAllowManagerOverride = new System.Windows.Forms.CheckBox();
      _cbAllowManagerOverride.Location = new System.Drawing.Point(30, 65);
      _cbAllowManagerOverride.Text = "Allow Manager Override";
      _cbAllowManagerOverride.Size = new System.Drawing.Size(27, 14);
      _cbAllowManagerOverride.TabIndex = 3;
      _cbAllowManagerOverride.Name = "cbAllowManagerOverride";
      _cbAllowManagerOverride.AutoSize = true;
      _page.Controls.Add(_cbAllowManagerOverride);

      _page.ResumeLayout(false);
      _page.PerformLayout();
      return _page;
    }

    #endregion


    /// <summary>
    /// Loads the page.
    /// </summary>
    public void LoadPage() {
      // CreatePage must have run first; until then both check box fields are null and this line
      // throws.
      _cbAllowCashierOverride.Checked = ConnectorSettings.Current.CashierBypassAddressValidation;
      _cbAllowManagerOverride.Checked = ConnectorSettings.Current.ManagerBypassAddressValidation;      
    }

    #region Page Validation Methods

    /// <summary>
    /// Processes the OK.
    /// </summary>
    /// <param name="settings">The Settings.</param>
    /// <returns></returns>
    public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings) {      
      //Store the value
      ConnectorSettings.Current.CashierBypassAddressValidation = _cbAllowCashierOverride.Checked;
      // Both flags are written onto the shared settings object before it is added, so the list
      // receives the new values.
      ConnectorSettings.Current.ManagerBypassAddressValidation = _cbAllowManagerOverride.Checked;
      //Store it
      settings.AddSettings(ConnectorSettings.Current);
      // Always reports success, since nothing here rejects any combination of the two boxes.
      return true;
    }

    #endregion


    #region Private Members

    private IConfiguration _config;
    /// <summary>
    /// Set by CreatePage and then reused by LoadPage and ProcessOK, which work on the same controls
    /// the page shows.
    /// </summary>
    private System.Windows.Forms.TabPage _page;
    private System.Windows.Forms.CheckBox _cbAllowCashierOverride;
    private System.Windows.Forms.CheckBox _cbAllowManagerOverride;

    #endregion

  }
}
