/*
 * Adds an admin-only Advanced configuration tab with a Scan to Redeem group holding check boxes
 * for entering a quantity and an amount. CreatePage builds the group and its two boxes, and it
 * must run before LoadPage and ProcessOK, which use the control fields it fills. LoadPage copies
 * ShowScanToRedeemQuantity and ShowScanToRedeemAmount from the shared ConnectorSettings.Current
 * into the boxes. ProcessOK writes the box states back and adds that object to the given settings
 * list, while ProcessCancel adds it without taking the box states.
 */
using System.Drawing;
using System.ServiceModel;

namespace LorlaVel.POSConnector.Core {
  /// <summary>
  /// Advanced Config Page.
  /// </summary>
  [ExtensionConfigPage("Advanced", RequireAdmin = true, ExposeToOtherExtensions = false)]
  public class AdvancedConfigTab {

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="AdvancedConfigTab"/> class.
    /// </summary>
    /// <param name="config">The config.</param>
    public AdvancedConfigTab(IConfiguration config) {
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

      _page.SuspendLayout();

      _page.Text = "Advanced";
      _page.Location = new System.Drawing.Point(4, 23);
      _page.Padding = new System.Windows.Forms.Padding(3);
      _page.Size = new System.Drawing.Size(406, 212);
      _page.UseVisualStyleBackColor = true;
      _page.Name = "tabAdvanced";

      _scanToRedeemGroup = new System.Windows.Forms.GroupBox();
      // The group box suspends its own layout so that its children are placed in one pass, and it
      // is resumed before the page at the end.
      _scanToRedeemGroup.SuspendLayout();
      _scanToRedeemGroup.Location = new System.Drawing.Point(6, 6);
      _scanToRedeemGroup.Name = "scanToRedeemGroup";
      _scanToRedeemGroup.Size = new System.Drawing.Size(394, 58);
      _scanToRedeemGroup.TabIndex = 0;
      _scanToRedeemGroup.TabStop = false;
      _scanToRedeemGroup.Text = "Scan to Redeem";

      _scanToRedeemQuantityCheckBox = new System.Windows.Forms.CheckBox();
      // With AutoSize on, the box sizes itself to fit its text, and the Size given below is
      // overridden.
      _scanToRedeemQuantityCheckBox.AutoSize = true;
      _scanToRedeemQuantityCheckBox.Location = new System.Drawing.Point(19, 21);
      _scanToRedeemQuantityCheckBox.Name = "scanToRedeemQuantityCheckBox";
      _scanToRedeemQuantityCheckBox.Size = new System.Drawing.Size(107, 18);
      _scanToRedeemQuantityCheckBox.TabIndex = 0;
      _scanToRedeemQuantityCheckBox.Text = "Enter Quantity";
      _scanToRedeemQuantityCheckBox.UseVisualStyleBackColor = true;
      _scanToRedeemGroup.Controls.Add(_scanToRedeemQuantityCheckBox);

      _scanToRedeemAmountCheckBox = new System.Windows.Forms.CheckBox();
      _scanToRedeemAmountCheckBox.AutoSize = true;
      // At x 204 this box sits beside the quantity box, which spans x 19 to 126, on the same row
      // inside the 394-wide group rather than below it.
      _scanToRedeemAmountCheckBox.Location = new System.Drawing.Point(204, 21);
      _scanToRedeemAmountCheckBox.Name = "scanToRedeemAmountCheckBox";
      _scanToRedeemAmountCheckBox.Size = new System.Drawing.Size(104, 18);
      _scanToRedeemAmountCheckBox.TabIndex = 1;
      _scanToRedeemAmountCheckBox.Text = "Enter Amount";
      _scanToRedeemAmountCheckBox.UseVisualStyleBackColor = true;
      _scanToRedeemGroup.Controls.Add(_scanToRedeemAmountCheckBox);

      // The group joins the page only after both boxes are already in it, so the page receives the
      // finished group.
      _page.Controls.Add(_scanToRedeemGroup);

      _scanToRedeemGroup.ResumeLayout(false);
      _scanToRedeemGroup.PerformLayout();
      _page.ResumeLayout(false);
      _page.PerformLayout();
      return _page;
    }

    #endregion

    /// <summary>
    /// Loads the page.
    /// </summary>
    public void LoadPage() {
      // CreatePage must have run first; until then these check box fields are null.
      _scanToRedeemQuantityCheckBox.Checked = ConnectorSettings.Current.ShowScanToRedeemQuantity;
      _scanToRedeemAmountCheckBox.Checked = ConnectorSettings.Current.ShowScanToRedeemAmount;
    }

    #region Page Validation Methods

    /// <summary>
    /// Determines whether this is default page.
    /// </summary>
    /// <returns>
    /// 	<c>true</c> if this instance is default page; otherwise, <c>false</c>.
    /// </returns>
    public bool DefaultPage() {
      // Returns true on every call, and nothing in this class changes that.
      return true;
    }

    /// <summary>
    /// Validates the configuration.
    /// </summary>
    /// <returns></returns>
    public bool ValidateConfiguration() {
      // Accepts any state, since the two flags are independent booleans and no combination is
      // invalid.
      return true;
    }

    #endregion

    /// <summary>
    /// Processes the cancel.
    /// </summary>
    /// <param name="settings">The Settings.</param>
    public void ProcessCancel(LorlaVel.VSFramework.Configuration.SettingsList settings) {
      // Adds ConnectorSettings.Current unchanged, so unsaved check box changes on this page are
      // dropped while the shared settings still reach the list.
      settings.AddSettings(ConnectorSettings.Current);
    }

    /// <summary>
    /// Processes the OK.
    /// </summary>
    /// <param name="settings">The Settings.</param>
    /// <returns></returns>
    public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings) {
      //Store the value
      ConnectorSettings.Current.ShowScanToRedeemQuantity = _scanToRedeemQuantityCheckBox.Checked;
      // Both flags are written onto the shared object before it is added, so the list receives the
      // new values.
      ConnectorSettings.Current.ShowScanToRedeemAmount = _scanToRedeemAmountCheckBox.Checked;

      //Store it
      settings.AddSettings(ConnectorSettings.Current);
      // Always returns true, as no value read from the boxes can fail.
      return true;
    }

    #region Private Members

    private IConfiguration _config;
    private System.Windows.Forms.TabPage _page;
    private System.Windows.Forms.GroupBox _scanToRedeemGroup;
    private System.Windows.Forms.CheckBox _scanToRedeemQuantityCheckBox;
    private System.Windows.Forms.CheckBox _scanToRedeemAmountCheckBox;

    #endregion

  }
}
