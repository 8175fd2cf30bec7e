/*
 * Builds an admin-only tab that picks one of three digital receipt modes, stored as an integer in
 * RMSConnectorSettings.Current.SendDigitalReceipts: 0 never sends, 1 prompts the cashier on each
 * transaction, 2 sends automatically. The three radio buttons sit directly on the page, so
 * checking one clears the others. CreatePage must run before LoadPage and ProcessOK because it
 * creates the buttons they use.
 */
using LorlaVel.POSConnector.Core;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.Configuration
{
  [ExtensionConfigPage("DigitalReceipt", RequireAdmin = true, ExposeToOtherExtensions = false)]
  public class DigitalReceiptTab
  {
    private IConfiguration _config;
    private TabPage _page;
    private RadioButton _rbNever;
    private RadioButton _rbPrompt;
    private RadioButton _rbAlways;
    private CheckBox _cbPromptForEmail;

    public DigitalReceiptTab(IConfiguration config)
    {
      _config = config;
    }

    /// <summary>
    /// Creates the page and the three radio buttons and keeps them in fields. The middle button is
    /// wider (300 pixels) to fit its longer caption.
    /// </summary>
    public TabPage CreatePage()
    {
      _page = new TabPage();
      _page.SuspendLayout();

      _page.Text = "Digital Receipt";
      _page.Location = new System.Drawing.Point(4, 23);
      _page.Padding = new System.Windows.Forms.Padding(3);
      _page.Size = new System.Drawing.Size(406, 212);
      _page.UseVisualStyleBackColor = true;
      _page.Name = "tabDigitalReceipt";

      _rbNever = new RadioButton();
      _rbNever.Location = new System.Drawing.Point(20, 19);
      _rbNever.Name = "rbNever";
      _rbNever.Size = new System.Drawing.Size(186, 20);
      _rbNever.TabIndex = 1;
      _rbNever.TabStop = true;
      _rbNever.Text = "Never send digital receipts";
      _rbNever.UseVisualStyleBackColor = true;

      _rbPrompt = new RadioButton();
      _rbPrompt.Location = new System.Drawing.Point(20, 42);
      _rbPrompt.Name = "rbPrompt";
      _rbPrompt.Size = new System.Drawing.Size(300, 20);
      _rbPrompt.TabIndex = 2;
      _rbPrompt.TabStop = true;
      _rbPrompt.Text = "Prompt cashier on each transaction";
      _rbPrompt.UseVisualStyleBackColor = true;

      _rbAlways = new RadioButton();
      _rbAlways.Location = new System.Drawing.Point(20, 65);
      _rbAlways.Name = "rbAlways";
      _rbAlways.Size = new System.Drawing.Size(186, 20);
      _rbAlways.TabIndex = 3;
      _rbAlways.TabStop = true;
      _rbAlways.Text = "Send receipts automatically";
      _rbAlways.UseVisualStyleBackColor = true;

      _page.Controls.Add(_rbNever);
      _page.Controls.Add(_rbPrompt);
      _page.Controls.Add(_rbAlways);

      _page.ResumeLayout(false);
      _page.PerformLayout();

      return _page;
    }

    /// <summary>
    /// Unknown stored values, such as 5 or -1, fall to the default and show Never; pressing OK then
    /// saves 0.
    /// </summary>
    public void LoadPage()
    {
      switch (RMSConnectorSettings.Current.SendDigitalReceipts)
      {
        case 0:
          _rbNever.Checked = true;
          break;

        case 1:
          _rbPrompt.Checked = true;
          break;

        case 2:
          _rbAlways.Checked = true;
          break;

        default:
          _rbNever.Checked = true;
          break;
      }
    }

    /// <summary>
    /// These three checks always pass, so the tab never blocks or rejects OK.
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
    /// Hands the shared settings object to the list as it is, without reading the radio buttons.
    /// </summary>
    public void ProcessCancel(VSFramework.Configuration.SettingsList settings)
    {
      settings.AddSettings(RMSConnectorSettings.Current);
    }

    /// <summary>
    /// If no option is checked, the stored value is left unchanged.
    /// </summary>
    public bool ProcessOK(VSFramework.Configuration.SettingsList settings)
    {
      // The buttons are tested in the order Never, Prompt, Always. After LoadPage exactly one is
      // checked, giving a single value of 0, 1 or 2.
      if (_rbNever.Checked)
      {
        RMSConnectorSettings.Current.SendDigitalReceipts = 0;
      }
      else if (_rbPrompt.Checked)
      {
        RMSConnectorSettings.Current.SendDigitalReceipts = 1;
      }
      else if (_rbAlways.Checked)
      {
        RMSConnectorSettings.Current.SendDigitalReceipts = 2;
      }

      settings.AddSettings(RMSConnectorSettings.Current);
      return true;
    }
  }
}
