/*
 * Builds the Web Service page of the configuration dialog, where the user picks the standard
 * service address or enters a custom URL held in ConnectorSettings.Current. The radio buttons and
 * the text box ask the host to refresh its buttons whenever they change, and EnableOK then decides
 * whether OK is allowed. ValidateOK copies the choice and the text into the shared settings;
 * ProcessOK saves them and ProcessCancel reloads them to drop the edits. CreatePage must run
 * before LoadPage, EnableOK, ValidateOK or any handler, since these use its controls.
 */
using System;
using System.Windows.Forms;

using LorlaVel.VSFramework.Configuration;
using LorlaVel.CommonControls;
using LorlaVel.VSFramework;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector
{
    #region Web Service Config Tab

    [ExtensionConfigPage("Service", RequireAdmin = true)]
    public class WebServiceConfigTab
    {
        private TabPage _page;
        private RadioButton _rbStandard;
        private RadioButton _rbCustom;
        private TextBox _txtCustomUrl;
        /// <summary>
        /// The host dialog, used here only to ask it to recompute its button states.
        /// </summary>
        private IConfiguration _config;

        public WebServiceConfigTab(IConfiguration config)
        {
            _config = config;
        }

        public TabPage CreatePage()
        {
            _page = new TabPage();
            this._rbStandard = new RadioButton();
            this._rbCustom = new RadioButton();
            this._txtCustomUrl = new TextBox();

            _page.SuspendLayout();

            // 
            // rbStandard
            // 
            this._rbStandard.AutoSize = true;
            this._rbStandard.Location = new System.Drawing.Point(29, 33);
            this._rbStandard.Margin = new Padding(3, 4, 3, 4);
            this._rbStandard.Name = "rbStandard";
            this._rbStandard.Size = new System.Drawing.Size(78, 20);
            this._rbStandard.TabIndex = 0;
            // Both radio buttons sit on the same page, so checking one unchecks the other
            // automatically.
            this._rbStandard.TabStop = true;
            this._rbStandard.Text = "Standard";
            this._rbStandard.UseVisualStyleBackColor = true;
            // CheckedChanged fires for the button being unchecked as well as the one being
            // checked, so one switch can refresh the host's buttons twice.
            this._rbStandard.CheckedChanged += new EventHandler(radiobutton_CheckedChanged);
            // 
            // rbCustom
            // 
            this._rbCustom.AutoSize = true;
            this._rbCustom.Location = new System.Drawing.Point(29, 62);
            this._rbCustom.Margin = new Padding(3, 4, 3, 4);
            this._rbCustom.Name = "rbCustom";
            this._rbCustom.Size = new System.Drawing.Size(69, 20);
            this._rbCustom.TabIndex = 1;
            this._rbCustom.TabStop = true;
            this._rbCustom.Text = "Custom";
            this._rbCustom.UseVisualStyleBackColor = true;
            this._rbCustom.CheckedChanged += new EventHandler(radiobutton_CheckedChanged);
            // 
            // txtCustomUrl
            // 
            this._txtCustomUrl.Location = new System.Drawing.Point(106, 60);
            this._txtCustomUrl.Margin = new Padding(3, 4, 3, 4);
            this._txtCustomUrl.Name = "txtCustomUrl";
            this._txtCustomUrl.Size = new System.Drawing.Size(294, 23);
            this._txtCustomUrl.TabIndex = 2;
            // Typing in the URL box selects Custom, so the typed address is the one used.
            this._txtCustomUrl.TextChanged += new EventHandler(this.txtCustomUrl_TextChanged);
            this._txtCustomUrl.Enter += new EventHandler(this.txtCustomUrl_Enter);

            // 
            // tab
            // 
            this._page.Controls.Add(this._txtCustomUrl);
            this._page.Controls.Add(this._rbCustom);
            this._page.Controls.Add(this._rbStandard);
            this._page.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._page.Padding = new Padding(3, 4, 3, 4);
            this._page.Name = "WebServiceSettings";
            this._page.Text = "Web Service";
            this._page.ResumeLayout(false);
            this._page.PerformLayout();

            return _page;
        }

        public bool EnableOK()
        {
            // Standard always allows OK. Custom allows it only with text: Custom with an empty box
            // gives false, and Custom with "x" gives true.
            return (_rbStandard.Checked || (_rbCustom.Checked && _txtCustomUrl.Text.Length > 0));
        }

        public void LoadPage()
        {
            // The text must be set before the radio buttons, because a changed text fires
            // TextChanged, which checks Custom. For example, with a stored URL and UseDefaultUrl
            // true, filling the box checks Custom, and the next line then switches back to
            // Standard.
            if (ConnectorSettings.Current.CustomUrl != null)
            {
                _txtCustomUrl.Text = ConnectorSettings.Current.CustomUrl;
            }

            if (ConnectorSettings.Current.UseDefaultUrl)
            {
                _rbStandard.Checked = true;
            }
            else
            {
                _rbCustom.Checked = true;
            }
        }

        void radiobutton_CheckedChanged(object sender, EventArgs e)
        {
            _config.UpdateButtonState();
        }

        void txtCustomUrl_Enter(object sender, EventArgs e)
        {
            _txtCustomUrl.SelectAll();
        }

        void txtCustomUrl_TextChanged(object sender, EventArgs e)
        {
            // Editing the URL, including when LoadPage fills it, moves the choice to Custom before
            // the host's buttons are refreshed.
            _rbCustom.Checked = true;
            _config.UpdateButtonState();
        }

        /// <summary>
        /// Checks the values held in settings rather than the controls. Any URL passes when the
        /// standard address is chosen; a custom choice needs a non-empty URL.
        /// </summary>
        public bool ValidateConfiguration()
        {
            if (ConnectorSettings.Current.UseDefaultUrl)
            {
                return true;
            }

            if (string.IsNullOrEmpty(ConnectorSettings.Current.CustomUrl))
            {
                return false;
            }

            return true;
        }

        public bool ValidateOK()
        {
            // The URL text is stored even when Standard is chosen, so the custom address is kept
            // for later use.
            ConnectorSettings.Current.UseDefaultUrl = _rbStandard.Checked;
            ConnectorSettings.Current.CustomUrl = _txtCustomUrl.Text;
            return true;
        }

        public void ProcessCancel()
        {
            ConnectorSettings.Current.Load();
        }

        public bool ProcessOK()
        {
            ConnectorSettings.Current.Save();
            return true;
        }
    }

    #endregion
}
