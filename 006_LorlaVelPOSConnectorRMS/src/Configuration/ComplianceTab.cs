/*
 * Builds an admin-only tab where the cashier and manager override levels for compliance failures
 * are each chosen from four radio buttons. Each set of four sits in its own group box, and
 * WinForms makes radio buttons exclusive only within one container, so the cashier and manager
 * choices stay independent. LoadPage maps the stored integer level (1 none, 2 address validation
 * failures, 3 all compliance failures, 4 the no-submit option) onto a checked button. ProcessOK
 * maps the checked button back to that integer on RMSConnectorSettings.Current. CreatePage has to
 * run before either of them, since it creates the buttons they use.
 */
using LorlaVel.POSConnector.Core;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.Configuration
{
  [ExtensionConfigPage("Compliance", RequireAdmin = true, ExposeToOtherExtensions = false)]
  public class ComplianceTab
  {
    /// <summary>
    /// Stored from the constructor; no member shown here reads it.
    /// </summary>
    private Core.IConfiguration _config;
    private TabPage _page;
    private GroupBox _gbCashier;
    private GroupBox _gbManager;
    private RadioButton _rbCashierNone;
    private RadioButton _rbCashierAddress;
    private RadioButton _rbCashierCompliance;
    private RadioButton _rbCashierNoSubmit;
    private RadioButton _rbManagerNone;
    private RadioButton _rbManagerAddress;
    private RadioButton _rbManagerCompliance;
    private RadioButton _rbManagerNoSubmit;

    public ComplianceTab(IConfiguration config)
    {
      _config = config;
    }

    /// <summary>
    /// Creates the page, two group boxes and eight radio buttons, keeping each in a field for
    /// LoadPage and ProcessOK. Layout is suspended while the controls are built and is performed
    /// once at the end.
    /// </summary>
    public TabPage CreatePage()
    {
      _page = new TabPage();
      _page.SuspendLayout();

      _page.Text = "Compliance";
      _page.Location = new System.Drawing.Point(4, 23);
      _page.Padding = new System.Windows.Forms.Padding(3);
      _page.Size = new System.Drawing.Size(406, 212);
      _page.UseVisualStyleBackColor = true;
      _page.Name = "tabCompliance";

      // Buttons are placed 23 pixels apart (y = 19, 42, 65, 88) inside their group box. Their tab
      // indices run 1 to 4 in the same order as the level values they stand for.
      _rbCashierNone = new RadioButton();
      _rbCashierNone.Location = new System.Drawing.Point(6, 19);
      _rbCashierNone.Name = "rbCashierNone";
      _rbCashierNone.Size = new System.Drawing.Size(186, 17);
      _rbCashierNone.TabIndex = 1;
      _rbCashierNone.TabStop = true;
      _rbCashierNone.Text = "None";
      _rbCashierNone.UseVisualStyleBackColor = true;

      _rbCashierAddress = new RadioButton();
      _rbCashierAddress.Location = new System.Drawing.Point(6, 42);
      _rbCashierAddress.Name = "rbCashierAddress";
      _rbCashierAddress.Size = new System.Drawing.Size(186, 17);
      _rbCashierAddress.TabIndex = 2;
      _rbCashierAddress.TabStop = true;
      _rbCashierAddress.Text = "Address Validation Failures";
      _rbCashierAddress.UseVisualStyleBackColor = true;

      _rbCashierCompliance = new RadioButton();
      _rbCashierCompliance.Location = new System.Drawing.Point(6, 65);
      _rbCashierCompliance.Name = "rbCashierCompliance";
      _rbCashierCompliance.Size = new System.Drawing.Size(186, 17);
      _rbCashierCompliance.TabIndex = 3;
      _rbCashierCompliance.TabStop = true;
      _rbCashierCompliance.Text = "All Compliance Failures";
      _rbCashierCompliance.UseVisualStyleBackColor = true;

      _rbCashierNoSubmit = new RadioButton();
      _rbCashierNoSubmit.Location = new System.Drawing.Point(6, 88);
      _rbCashierNoSubmit.Name = "rbCashierNoSubmit";
      _rbCashierNoSubmit.Size = new System.Drawing.Size(186, 17);
      _rbCashierNoSubmit.TabIndex = 4;
      _rbCashierNoSubmit.TabStop = true;
      _rbCashierNoSubmit.Text = "Allow no submit option";
      _rbCashierNoSubmit.UseVisualStyleBackColor = true;

      // Adding the buttons to this box, not to the page, limits their mutual exclusion to the
      // cashier choice alone.
      _gbCashier = new GroupBox();
      _gbCashier.Controls.Add(_rbCashierNoSubmit);
      _gbCashier.Controls.Add(_rbCashierCompliance);
      _gbCashier.Controls.Add(_rbCashierAddress);
      _gbCashier.Controls.Add(_rbCashierNone);
      _gbCashier.Location = new System.Drawing.Point(12, 12);
      _gbCashier.Name = "gbCashier";
      _gbCashier.Size = new System.Drawing.Size(187, 188);
      _gbCashier.TabIndex = 1;
      _gbCashier.TabStop = false;
      _gbCashier.Text = "Allow Cashier Overrides";

      _rbManagerNone = new RadioButton();
      _rbManagerNone.Location = new System.Drawing.Point(6, 19);
      _rbManagerNone.Name = "rbManagerNone";
      _rbManagerNone.Size = new System.Drawing.Size(186, 17);
      _rbManagerNone.TabIndex = 1;
      _rbManagerNone.TabStop = true;
      _rbManagerNone.Text = "None";
      _rbManagerNone.UseVisualStyleBackColor = true;

      _rbManagerAddress = new RadioButton();
      _rbManagerAddress.Location = new System.Drawing.Point(6, 42);
      _rbManagerAddress.Name = "rbManagerAddress";
      _rbManagerAddress.Size = new System.Drawing.Size(186, 17);
      _rbManagerAddress.TabIndex = 2;
      _rbManagerAddress.TabStop = true;
      _rbManagerAddress.Text = "Address Validation Failures";
      _rbManagerAddress.UseVisualStyleBackColor = true;

      _rbManagerCompliance = new RadioButton();
      _rbManagerCompliance.Location = new System.Drawing.Point(6, 65);
      _rbManagerCompliance.Name = "rbManagerCompliance";
      _rbManagerCompliance.Size = new System.Drawing.Size(186, 17);
      _rbManagerCompliance.TabIndex = 3;
      _rbManagerCompliance.TabStop = true;
      _rbManagerCompliance.Text = "All Compliance Failures";
      _rbManagerCompliance.UseVisualStyleBackColor = true;

      _rbManagerNoSubmit = new RadioButton();
      _rbManagerNoSubmit.Location = new System.Drawing.Point(6, 88);
      _rbManagerNoSubmit.Name = "rbManagerNoSubmit";
      _rbManagerNoSubmit.Size = new System.Drawing.Size(186, 17);
      _rbManagerNoSubmit.TabIndex = 4;
      _rbManagerNoSubmit.TabStop = true;
      _rbManagerNoSubmit.Text = "Allow no submit option";
      _rbManagerNoSubmit.UseVisualStyleBackColor = true;

      // Sits at x = 204, just right of the cashier box (12 + 187 wide = 199), and has the same
      // size.
      _gbManager = new GroupBox();
      _gbManager.Controls.Add(_rbManagerNoSubmit);
      _gbManager.Controls.Add(_rbManagerCompliance);
      _gbManager.Controls.Add(_rbManagerAddress);
      _gbManager.Controls.Add(_rbManagerNone);
      _gbManager.Location = new System.Drawing.Point(204, 12);
      _gbManager.Name = "gbManager";
      _gbManager.Size = new System.Drawing.Size(187, 188);
      _gbManager.TabIndex = 2;
      _gbManager.TabStop = false;
      _gbManager.Text = "Allow Manager Overrides";

      _page.Controls.Add(_gbCashier);
      _page.Controls.Add(_gbManager);

      _page.ResumeLayout(false);
      _page.PerformLayout();

      return _page;
    }

    /// <summary>
    /// Any stored level outside 1 to 4, such as 0 for a value that was never set, falls to the
    /// default and shows None; pressing OK then saves it as 1.
    /// </summary>
    public void LoadPage()
    {
      switch (RMSConnectorSettings.Current.CashierComplianceOverrideLevel)
      {
        case 1:
          _rbCashierNone.Checked = true;
          break;
        case 2:
          _rbCashierAddress.Checked = true;
          break;
        case 3:
          _rbCashierCompliance.Checked = true;
          break;
        case 4:
          _rbCashierNoSubmit.Checked = true;
          break;
        default:
          _rbCashierNone.Checked = true;
          break;
      }
      // Uses the same mapping as the cashier switch, read from the manager level.
      switch (RMSConnectorSettings.Current.ManagerComplianceOverrideLevel)
      {
        case 1:
          _rbManagerNone.Checked = true;
          break;
        case 2:
          _rbManagerAddress.Checked = true;
          break;
        case 3:
          _rbManagerCompliance.Checked = true;
          break;
        case 4:
          _rbManagerNoSubmit.Checked = true;
          break;
        default:
          _rbManagerNone.Checked = true;
          break;
      }
    }

    /// <summary>
    /// EnableOK, ValidateConfiguration and ValidateOK all return true, so this tab never blocks or
    /// rejects the OK action.
    /// </summary>
    public bool EnableOK()
    {
      return true;
    }

    public bool ValidateConfiguration()
    {
      return true;
    }

    public bool ValidateOK()
    {
      return true;
    }

    /// <summary>
    /// Adds the shared settings object to the list without copying anything from the radio buttons,
    /// so choices made on this tab are not applied.
    /// </summary>
    public void ProcessCancel(VSFramework.Configuration.SettingsList settings)
    {
      settings.AddSettings(RMSConnectorSettings.Current);
    }

    /// <summary>
    /// Once LoadPage has run, one button in each group is checked, so each chain sets exactly one
    /// level from 1 to 4.
    /// </summary>
    public bool ProcessOK(VSFramework.Configuration.SettingsList settings)
    {
      if (_rbCashierNone.Checked)
      {
        RMSConnectorSettings.Current.CashierComplianceOverrideLevel = 1;
      }
      else if (_rbCashierAddress.Checked)
      {
        RMSConnectorSettings.Current.CashierComplianceOverrideLevel = 2;
      }
      else if (_rbCashierCompliance.Checked)
      {
        RMSConnectorSettings.Current.CashierComplianceOverrideLevel = 3;
      }
      else if (_rbCashierNoSubmit.Checked)
      {
        RMSConnectorSettings.Current.CashierComplianceOverrideLevel = 4;
      }
      if (_rbManagerNone.Checked)
      {
        RMSConnectorSettings.Current.ManagerComplianceOverrideLevel = 1;
      }
      else if (_rbManagerAddress.Checked)
      {
        RMSConnectorSettings.Current.ManagerComplianceOverrideLevel = 2;
      }
      else if (_rbManagerCompliance.Checked)
      {
        RMSConnectorSettings.Current.ManagerComplianceOverrideLevel = 3;
      }
      else if (_rbManagerNoSubmit.Checked)
      {
        RMSConnectorSettings.Current.ManagerComplianceOverrideLevel = 4;
      }

      // Hands the updated shared settings object to the list and returns true.
      settings.AddSettings(RMSConnectorSettings.Current);
      return true;
    }
  }
}
