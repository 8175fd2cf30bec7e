/*
 * Builds an admin-only tab that assigns each of five values (points balance, loyalty currency
 * balance, sales tax, shipping, coupon code) to one of nine numbered session variables, or to
 * none. Each drop-down lists "<None>" followed by "Variable 1" to "Variable 9", so a combo's
 * selected index is the variable number stored in RMSConnectorSettings.Current, with 0 meaning
 * none. EnterComboBox and LeaveComboBox share _currentIndex to stop two combos from holding the
 * same variable: the index seen on entering a combo is restored if the new choice clashes.
 * CreatePage must run first, then LoadPage, which fills the combos and builds the list that the
 * clash check walks.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
  [ExtensionConfigPage("SessionVariables", RequireAdmin = true, ExposeToOtherExtensions = false)]
  public class SessionVariablesTab
  {
    private IConfiguration _config;
    private TabPage _page;
    private Label _pointsLabel;
    private Label _currencyLabel;
    private Label _taxLabel;
    private Label _shippingLabel;
    private Label _couponLabel;
    private ComboBox _pointsCombo;
    private ComboBox _currencyCombo;
    private ComboBox _taxCombo;
    private ComboBox _shippingCombo;
    private ComboBox _couponCombo;
    /// <summary>
    /// Filled by LoadPage in the order points, currency, tax, shipping, coupon. LeaveComboBox walks
    /// it, and it stays null until LoadPage has run.
    /// </summary>
    private ComboBox[] _comboList;
    /// <summary>
    /// Holds the selected index of whichever combo last gained focus. One field serves all five
    /// combos because only one can hold focus at a time.
    /// </summary>
    private int _currentIndex;

    public SessionVariablesTab(IConfiguration config)
    {
      _config = config;
    }

    public TabPage CreatePage()
    {
      _page = new TabPage();
      _page.SuspendLayout();

      _page.Text = "Session Variables";
      _page.Location = new System.Drawing.Point(4, 23);
      _page.Padding = new System.Windows.Forms.Padding(3);
      _page.Size = new System.Drawing.Size(406, 212);
      _page.UseVisualStyleBackColor = true;
      _page.Name = "tabSessionVariables";

      _pointsLabel = new Label();
      _pointsLabel.Location = new System.Drawing.Point(20, 19);
      _pointsLabel.Name = "pointsLabel";
      _pointsLabel.Size = new System.Drawing.Size(150, 20);
      _pointsLabel.TabIndex = 1;
      _pointsLabel.TabStop = false;
      _pointsLabel.Text = "Current Point Balance";

      _pointsCombo = new ComboBox();
      // DropDownList style lets the user pick listed entries only, so a selection is always a list
      // position and never typed text.
      _pointsCombo.DropDownStyle = ComboBoxStyle.DropDownList;
      _pointsCombo.Location = new System.Drawing.Point(180, 16);
      _pointsCombo.Name = "pointsCombo";
      _pointsCombo.Size = new System.Drawing.Size(140, 21);
      _pointsCombo.TabIndex = 2;
      _pointsCombo.TabStop = true;
      _pointsCombo.Enter += EnterComboBox;
      _pointsCombo.Leave += LeaveComboBox;

      _currencyLabel = new Label();
      _currencyLabel.Location = new System.Drawing.Point(20, 47);
      _currencyLabel.Name = "currencyLabel";
      _currencyLabel.Size = new System.Drawing.Size(150, 20);
      _currencyLabel.TabIndex = 3;
      _currencyLabel.TabStop = false;
      _currencyLabel.Text = "Current Loyalty Currency Balance";

      _currencyCombo = new ComboBox();
      _currencyCombo.DropDownStyle = ComboBoxStyle.DropDownList;
      _currencyCombo.Location = new System.Drawing.Point(180, 44);
      _currencyCombo.Name = "currencyCombo";
      _currencyCombo.Size = new System.Drawing.Size(140, 21);
      _currencyCombo.TabIndex = 4;
      _currencyCombo.TabStop = true;
      _currencyCombo.Enter += EnterComboBox;
      _currencyCombo.Leave += LeaveComboBox;

      _taxLabel = new Label();
      _taxLabel.Location = new System.Drawing.Point(20, 75);
      _taxLabel.Name = "taxLabel";
      _taxLabel.Size = new System.Drawing.Size(150, 20);
      _taxLabel.TabIndex = 5;
      _taxLabel.TabStop = false;
      _taxLabel.Text = "POS.SalesTax";

      _taxCombo = new ComboBox();
      _taxCombo.DropDownStyle = ComboBoxStyle.DropDownList;
      _taxCombo.Location = new System.Drawing.Point(180, 72);
      _taxCombo.Name = "taxCombo";
      _taxCombo.Size = new System.Drawing.Size(140, 21);
      _taxCombo.TabIndex = 6;
      _taxCombo.TabStop = true;
      _taxCombo.Enter += EnterComboBox;
      _taxCombo.Leave += LeaveComboBox;

      _shippingLabel = new Label();
      _shippingLabel.Location = new System.Drawing.Point(20, 103);
      _shippingLabel.Name = "shippingLabel";
      _shippingLabel.Size = new System.Drawing.Size(150, 20);
      _shippingLabel.TabIndex = 7;
      _shippingLabel.TabStop = false;
      _shippingLabel.Text = "POS.Shipping";

      _shippingCombo = new ComboBox();
      _shippingCombo.DropDownStyle = ComboBoxStyle.DropDownList;
      _shippingCombo.Location = new System.Drawing.Point(180, 100);
      _shippingCombo.Name = "shippingCombo";
      _shippingCombo.Size = new System.Drawing.Size(140, 21);
      _shippingCombo.TabIndex = 8;
      _shippingCombo.TabStop = true;
      _shippingCombo.Enter += EnterComboBox;
      _shippingCombo.Leave += LeaveComboBox;

      _couponLabel = new Label();
      _couponLabel.Location = new System.Drawing.Point(20, 131);
      _couponLabel.Name = "couponLabel";
      _couponLabel.Size = new System.Drawing.Size(150, 20);
      _couponLabel.TabIndex = 7;
      _couponLabel.TabStop = false;
      _couponLabel.Text = "Coupon Code";

      _couponCombo = new ComboBox();
      _couponCombo.DropDownStyle = ComboBoxStyle.DropDownList;
      _couponCombo.Location = new System.Drawing.Point(180, 128);
      _couponCombo.Name = "couponCombo";
      _couponCombo.Size = new System.Drawing.Size(140, 21);
      _couponCombo.TabIndex = 8;
      _couponCombo.TabStop = true;
      _couponCombo.Enter += EnterComboBox;
      _couponCombo.Leave += LeaveComboBox;

      _page.Controls.Add(_couponCombo);
      _page.Controls.Add(_couponLabel);
      _page.Controls.Add(_shippingCombo);
      _page.Controls.Add(_shippingLabel);
      _page.Controls.Add(_taxCombo);
      _page.Controls.Add(_taxLabel);
      _page.Controls.Add(_currencyCombo);
      _page.Controls.Add(_currencyLabel);
      _page.Controls.Add(_pointsCombo);
      _page.Controls.Add(_pointsLabel);

      _page.ResumeLayout(false);
      _page.PerformLayout();

      return _page;
    }

    /// <summary>
    /// Records the combo's selection on entry so that LeaveComboBox can tell whether it changed and
    /// restore it on a clash.
    /// </summary>
    private void EnterComboBox(object sender, EventArgs e)
    {
      ComboBox cmb = sender as ComboBox;

      if (cmb == null)
      {
        return;
      }

      _currentIndex = cmb.SelectedIndex;
    }

    private void LeaveComboBox(object sender, EventArgs e)
    {
      ComboBox selectedComboBox = sender as ComboBox;

      if (selectedComboBox == null)
      {
        return;
      }

      // An unchanged selection needs no check.
      if (_currentIndex == selectedComboBox.SelectedIndex)
      {
        return;
      }

      // Index 0 is "<None>", which any number of combos may share.
      if (selectedComboBox.SelectedIndex == 0)
      {
        return;
      }

      // Example: points is entered at 3 and moved to 5 while tax already holds 5. The loop finds
      // tax, warns "Session variable 5 is already in use", sets points back to 3 and returns focus
      // to it.
      foreach (ComboBox comboBox in _comboList)
      {
        if (selectedComboBox == comboBox)
        {
          continue;
        }

        if (selectedComboBox.SelectedIndex == comboBox.SelectedIndex)
        {
          MessageBox.Show(
            _config.GetOwnerWindow(),
            string.Format("Session variable {0} is already in use. Resetting to original value.", selectedComboBox.SelectedIndex),
            "lorlaVel POS Connector",
            MessageBoxButtons.OK,
            MessageBoxIcon.Warning);

          // Restores the value seen on entry and puts focus back, so the user sees which combo was
          // reset.
          selectedComboBox.SelectedIndex = _currentIndex;
          selectedComboBox.Focus();

          return;
        }
      }
    }

    /// <summary>
    /// Fills the combos from the settings before building _comboList, which the clash check needs.
    /// </summary>
    public void LoadPage()
    {
      LoadComboBox(_pointsCombo, RMSConnectorSettings.Current.PointsSessionVariable);
      LoadComboBox(_currencyCombo, RMSConnectorSettings.Current.CurrencySessionVariable);
      LoadComboBox(_taxCombo, RMSConnectorSettings.Current.TaxSessionVariable);
      LoadComboBox(_shippingCombo, RMSConnectorSettings.Current.ShippingSessionVariable);
      LoadComboBox(_couponCombo, RMSConnectorSettings.Current.CouponCodeSessionVariable);

      _comboList = new ComboBox[] { _pointsCombo, _currencyCombo, _taxCombo, _shippingCombo, _couponCombo };
    }

    /// <summary>
    /// Adds ten entries so that position n is "Variable n" and position 0 is "&lt;None&gt;"; the
    /// stored integer is used directly as the index. BeginUpdate and EndUpdate hold off redrawing
    /// while the entries go in.
    /// </summary>
    private void LoadComboBox(ComboBox cmb, int index)
    {
      cmb.BeginUpdate();

      cmb.Items.Add("<None>");
      cmb.Items.Add("Variable 1");
      cmb.Items.Add("Variable 2");
      cmb.Items.Add("Variable 3");
      cmb.Items.Add("Variable 4");
      cmb.Items.Add("Variable 5");
      cmb.Items.Add("Variable 6");
      cmb.Items.Add("Variable 7");
      cmb.Items.Add("Variable 8");
      cmb.Items.Add("Variable 9");

      // Setting the index throws ArgumentOutOfRangeException for a stored value below -1 or at or
      // past the item count; -1 leaves nothing selected.
      cmb.SelectedIndex = index;

      cmb.EndUpdate();
    }

    /// <summary>
    /// Copies each combo's index straight into its setting, so the saved numbers run from 0 to 9,
    /// or -1 if a combo has no selection, and returns true.
    /// </summary>
    public bool ProcessOK(SettingsList settings)
    {
      RMSConnectorSettings.Current.PointsSessionVariable = _pointsCombo.SelectedIndex;
      RMSConnectorSettings.Current.CurrencySessionVariable = _currencyCombo.SelectedIndex;
      RMSConnectorSettings.Current.TaxSessionVariable = _taxCombo.SelectedIndex;
      RMSConnectorSettings.Current.ShippingSessionVariable = _shippingCombo.SelectedIndex;
      RMSConnectorSettings.Current.CouponCodeSessionVariable = _couponCombo.SelectedIndex;

      return true;
    }
  }
}
