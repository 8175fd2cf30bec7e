/*
 * Builds an administrator tab for editing the loyalty device key and service address, backed by
 * the shared ConnectorSettings.Current object. CreatePage must run before LoadPage, because
 * LoadPage and the event handlers use the controls it creates. LoadPage copies the stored values
 * into the text boxes. ProcessOK writes the boxes back and adds the settings to the list, while
 * ProcessCancel adds the settings without reading the boxes. A "Disabled" label stays visible
 * while the key box is empty.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Base.Configuration;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("LoyaltyDevice", RequireAdmin = true, ExposeToOtherExtensions = true)]
    public class LoyaltyDeviceConfigTab
    {
        IConfiguration _config;
        TabPage _page;
        public LoyaltyDeviceConfigTab(IConfiguration config)
        {
            _config = config;
        }
        private Label _lblKey;
        private TextBox _txtKey;
        private Label _disabled;
        private Label _lblService;
        private TextBox _txtService;

        public TabPage CreatePage()
        {
            _page = new TabPage();
            // Layout is held off while the controls are added. ResumeLayout(false) followed by
            // PerformLayout then runs a single layout pass at the end.
            _page.SuspendLayout();

            _page.Text = "Loyalty Device";
            _page.Location = new Point(4, 23);
            _page.Padding = new System.Windows.Forms.Padding(3);
            _page.Size = new Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name = "tabLoyaltyDevice";

            _lblKey = new Label();
            _lblKey.Location = new Point(22, 40);
            _lblKey.Text = "Key:";
            _lblKey.Size = new Size(27, 14);
            _lblKey.TabIndex = 0;
            _lblKey.Name = "lblKey";
            _lblKey.AutoSize = true;
            _page.Controls.Add(_lblKey);

            _txtKey = new TextBox();
            _txtKey.Location = new Point(75, 37);
            _txtKey.Name = "txtKey";
            _txtKey.Size = new Size(309, 22);
            _txtKey.TabIndex = 1;
            _txtKey.Enter += new System.EventHandler(TextCtl_Entered);
            _txtKey.TextChanged += new System.EventHandler(TextCtl_TextChanged);
            _page.Controls.Add(_txtKey);

            // This label is a status marker, not a caption. LoadPage and TextCtl_TextChanged
            // toggle its visibility from the key box.
            _disabled = new Label();
            _disabled.AutoSize = true;
            _disabled.Location = new Point(65, 70);
            _disabled.Name = "lblDisabled";
            _disabled.TabIndex = 2;
            _disabled.TabStop = false;
            _disabled.Text = "** Disabled **";
            _page.Controls.Add(_disabled);

            _lblService = new Label();
            _lblService.Location = new Point(22, 70);
            _lblService.Text = "Service:";
            _lblService.Size = new Size(27, 14);
            _lblService.TabIndex = 3;
            _lblService.Name = "lblService";
            _lblService.AutoSize = true;
            _page.Controls.Add(_lblService);

            _txtService = new TextBox();
            _txtService.Location = new Point(75, 67);
            _txtService.Name = "txtService";
            _txtService.Size = new Size(309, 22);
            _txtService.TabIndex = 4;
            _txtService.Enter += new System.EventHandler(TextCtl_Entered);
            _txtService.TextChanged += new System.EventHandler(TextCtl_TextChanged);
            _page.Controls.Add(_txtService);

            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        public void LoadPage()
        {
            this._txtKey.Text = ConnectorSettings.Current.LoyaltyDeviceKey;
            this._txtService.Text = ConnectorSettings.Current.LoyaltyCustomUrl;
            // Setting Text raises TextChanged only when the value changes, so visibility is set
            // here as well. For example, an empty stored key that leaves the box empty still shows
            // the label.
            this._disabled.Visible = string.IsNullOrEmpty(this._txtKey.Text);
        }

        private void TextCtl_Entered(object sender, EventArgs e)
        {
            // Selecting everything on focus means typing replaces the whole value rather than
            // appending to it.
            if (sender is TextBox) ((TextBox)sender).SelectAll();
        }

        private void TextCtl_TextChanged(object sender, EventArgs e)
        {
            // Both text boxes share this handler, but only key edits change the label. Service
            // edits pass through with no effect.
            if (sender is TextBox && sender == _txtKey)
                _disabled.Visible = string.IsNullOrEmpty(this._txtKey.Text);
        }

        public bool DefaultPage()
        {
            return true;
        }

        /// <summary>
        /// Checks the saved settings, not the text boxes, so unsaved edits are ignored. A
        /// whitespace-only key such as "  " fails here, although it hides the Disabled label, which
        /// tests only for empty.
        /// </summary>
        public bool ValidateConfiguration()
        {
            if (String.IsNullOrWhiteSpace(ConnectorSettings.Current.LoyaltyDeviceKey)) return false;
            if (String.IsNullOrWhiteSpace(ConnectorSettings.Current.LoyaltyCustomUrl)) return false;

            return true;
        }

        public void ProcessCancel(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            // The text boxes are not read, so edits made on the tab are dropped and the current
            // settings are passed on unchanged.
            settings.AddSettings(ConnectorSettings.Current);
        }

        public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            // Values are stored exactly as typed, without trimming. The method returns true
            // whether or not ValidateConfiguration would pass.
            ConnectorSettings.Current.LoyaltyDeviceKey = this._txtKey.Text;
            ConnectorSettings.Current.LoyaltyCustomUrl = this._txtService.Text;

            settings.AddSettings(ConnectorSettings.Current);
            return true;
        }
    }
}
