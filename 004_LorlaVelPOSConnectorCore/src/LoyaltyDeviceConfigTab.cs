/*
 * Builds a settings tab with three text boxes for a login domain, a key and a service address,
 * fills them from ConnectorSettings.Current, and writes them back when OK is processed. CreatePage
 * must run before LoadPage, ProcessOK or the event handlers, because they all use the controls it
 * creates and would otherwise hit null fields. A "** Disabled **" label is kept in step with the
 * key and domain boxes, both on load and on each edit of those two boxes. Cancel passes on the
 * current settings unchanged, so any edits in the boxes are dropped. Validation reads the stored
 * settings, not the boxes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using LorlaVel.VSFramework;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Loyalty device configuration tab
    /// </summary>
    [ExtensionConfigPage("LoyaltyDevice", RequireAdmin = true, ExposeToOtherExtensions = true)]
    public class LoyaltyDeviceConfigTab
    {
        readonly IConfiguration _config = null;
        TabPage _page = null;
        Label _lblDomain = null;
        TextBox _txtDomain = null;
        Label _lblKey = null;
        TextBox _txtKey = null;
        Label _disabled = null;
        Label _lblService = null;
        TextBox _txtService = null;

        /// <summary>
        /// Constructor
        /// </summary>
        public LoyaltyDeviceConfigTab(IConfiguration config)
        {
            _config = config;
        }

        /// <summary>
        /// Create tabpage
        /// </summary>
        public TabPage CreatePage()
        {
            _page = new TabPage();
            // Layout is suspended while the controls are added and resumed once at the end, so the
            // page is laid out a single time instead of after each Add.
            _page.SuspendLayout();
            _page.Text = "Loyalty Device";
            _page.Location = new Point(4, 23);
            _page.Padding = new Padding(3);
            _page.Size = new Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name = "tabLoyaltyDevice";

            _lblDomain = new Label();
            _lblDomain.Location = new Point(22, 40);
            _lblDomain.Text = "Login Domain:";
            _lblDomain.Size = new System.Drawing.Size(90, 14);
            _lblDomain.TabIndex = 0;
            _lblDomain.Name = "lblDomain";
            _lblDomain.AutoSize = true;
            _page.Controls.Add(_lblDomain);

            _txtDomain = new TextBox();
            _txtDomain.Location = new System.Drawing.Point(118, 37);
            _txtDomain.Name = "txtDomain";
            _txtDomain.Size = new System.Drawing.Size(265, 22);
            _txtDomain.TabIndex = 1;
            // The three text boxes share both handlers; the Enter handler selects all the text, so
            // typing replaces the old value.
            _txtDomain.Enter += TextCtl_Entered;
            _txtDomain.TextChanged += TextCtl_TextChanged;
            _page.Controls.Add(_txtDomain);

            _lblKey = new Label();
            _lblKey.Location = new Point(22, 70);
            _lblKey.Text = "Key:";
            _lblKey.Size = new System.Drawing.Size(90, 14);
            _lblKey.TabIndex = 2;
            _lblKey.Name = "lblKey";
            _lblKey.AutoSize = true;
            _page.Controls.Add(_lblKey);

            _txtKey = new TextBox();
            _txtKey.Location = new System.Drawing.Point(118, 67);
            _txtKey.Name = "txtKey";
            _txtKey.Size = new System.Drawing.Size(265, 22);
            _txtKey.TabIndex = 3;
            _txtKey.Enter += TextCtl_Entered;
            _txtKey.TextChanged += TextCtl_TextChanged;
            _page.Controls.Add(_txtKey);

            _lblService = new Label();
            _lblService.Location = new Point(22, 100);
            _lblService.Text = "Service:";
            _lblService.Size = new System.Drawing.Size(90, 14);
            _lblService.TabIndex = 4;
            _lblService.Name = "lblService";
            _lblService.AutoSize = true;
            _page.Controls.Add(_lblService);

            _txtService = new TextBox();
            _txtService.Location = new System.Drawing.Point(118, 97);
            _txtService.Name = "txtService";
            _txtService.Size = new System.Drawing.Size(265, 22);
            _txtService.TabIndex = 5;
            _txtService.Enter += TextCtl_Entered;
            _txtService.TextChanged += TextCtl_TextChanged;
            _page.Controls.Add(_txtService);

            // TabStop is false, so Tab moves only between the input boxes. LoadPage and
            // TextCtl_TextChanged set this label's visibility; it is not set here.
            _disabled = new Label();
            _disabled.AutoSize = true;
            _disabled.Location = new System.Drawing.Point(90, 130);
            _disabled.Name = "lblDisabled";
            _disabled.TabIndex = 6;
            _disabled.TabStop = false;
            _disabled.Text = "** Disabled **";
            _page.Controls.Add(_disabled);

            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        /// <summary>
        /// Load the Tab Page
        /// </summary>
        public void LoadPage()
        {
            // Each assignment to Text raises TextChanged, which may update the disabled label
            // while the boxes are only partly filled. The label is set again from the final values
            // once all three boxes are loaded.
            _txtDomain.Text = ConnectorSettings.Current.LoginDomain;
            _txtKey.Text = ConnectorSettings.Current.DeviceAccessKey;
            _txtService.Text = ConnectorSettings.Current.LoyaltyCustomUrl;
            // The label shows when the key is null or empty, or when the domain is null, empty or
            // only white space. A key of spaces alone, such as "  ", counts as set and hides the
            // label.
            _disabled.Visible = String.IsNullOrEmpty(_txtKey.Text) || String.IsNullOrWhiteSpace(_txtDomain.Text);
        }

        private void TextCtl_Entered(object sender, System.EventArgs e)
        {
            if (sender is TextBox)
            {
                ((TextBox)sender).SelectAll();
            }
        }

        private void TextCtl_TextChanged(object sender, System.EventArgs e)
        {
            if (sender is TextBox)
            {
                // Only the key and domain boxes affect the label, using the same test as LoadPage;
                // edits to the service box are ignored.
                if (sender == _txtKey || sender == _txtDomain)
                {
                    _disabled.Visible = String.IsNullOrEmpty(_txtKey.Text) || String.IsNullOrWhiteSpace(_txtDomain.Text);
                }
            }
        }

        /// <summary>
        /// return true for the page to automatically load.
        /// </summary>
        public bool DefaultPage()
        {
            return true;
        }


        /// <summary>
        /// Validate the configuration.  Returns false if it doesn't pass validation.
        /// </summary>
        public bool ValidateConfiguration()
        {
            // Checks the stored settings rather than the text boxes, so unsaved edits don't count.
            // The key and service address must both be non-blank; the login domain is not checked
            // here, so a blank domain still passes.
            if (String.IsNullOrWhiteSpace(ConnectorSettings.Current.DeviceAccessKey))
            {
                return false;
            }

            if (String.IsNullOrWhiteSpace(ConnectorSettings.Current.LoyaltyCustomUrl))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Process cancel button click
        /// </summary>
        public void ProcessCancel(SettingsList settings)
        {
            // The settings are passed on as they stand, without reading the text boxes.
            settings.AddSettings(ConnectorSettings.Current);
        }

        /// <summary>
        /// Process OK button click and save the settings to the configuration
        /// </summary>
        public bool ProcessOK(SettingsList settings)
        {
            // Text is copied exactly as typed, with no trimming or checks. The method always
            // returns true, so this page never refuses OK.
            ConnectorSettings.Current.LoginDomain = _txtDomain.Text;
            ConnectorSettings.Current.DeviceAccessKey = _txtKey.Text;
            ConnectorSettings.Current.LoyaltyCustomUrl = _txtService.Text;
            settings.AddSettings(ConnectorSettings.Current);
            return true;
        }
    }
}
