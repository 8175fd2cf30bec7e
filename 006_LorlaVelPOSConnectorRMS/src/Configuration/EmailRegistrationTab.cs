/*
 * Builds a settings tab for email auto-registration with one master checkbox and two override
 * checkboxes, loads them from RMSConnectorSettings.Current and stores them back on OK. CreatePage
 * must be called before LoadPage or ProcessOK, because both use the controls it creates. The
 * cashier and manager override boxes are enabled only while auto-registration is checked. The
 * CheckedChanged handler keeps them in step as the user clicks, and LoadPage sets them directly
 * after loading.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("EmailRegistration", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class EmailRegistrationTab
    {
        private IConfiguration _config;

        private TabPage _page;
        private CheckBox _cbEnableAutoRegistration;
        private CheckBox _cbAllowCashierOverride;
        private CheckBox _cbAllowManagerOverride;
        private CheckBox _cbDisplayButtonOnPOS;
        
        public EmailRegistrationTab(IConfiguration config)
        {
            _config = config;
        }
        
        public System.Windows.Forms.TabPage CreatePage()
        {
            _page = new TabPage();
            // Layout is held off until every control is added, then done in one pass by
            // PerformLayout.
            _page.SuspendLayout();

            _page.Text     = "Email Registration";
            _page.Location = new System.Drawing.Point(4, 23);
            _page.Padding  = new System.Windows.Forms.Padding(3);
            _page.Size     = new System.Drawing.Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name     = "tabEmailRegistration";

            this._cbEnableAutoRegistration             = new System.Windows.Forms.CheckBox();
            this._cbEnableAutoRegistration.Location    = new System.Drawing.Point(30, 45);
            this._cbEnableAutoRegistration.Text        = "Enable Email Auto-Registration";
            this._cbEnableAutoRegistration.Size        = new System.Drawing.Size(50, 14);
            this._cbEnableAutoRegistration.TabIndex    = 0;
            this._cbEnableAutoRegistration.Name        = "cbEnableAutoRegistration";
            this._cbEnableAutoRegistration.AutoSize    = true;
            // The handler is attached before LoadPage runs, so loading a stored true also fires
            // it.
            this._cbEnableAutoRegistration.CheckedChanged += new System.EventHandler(this._cbEnableAutoRegistration_CheckedChanged);

            _page.Controls.Add(_cbEnableAutoRegistration);

            this._cbAllowCashierOverride              = new System.Windows.Forms.CheckBox();
            // The override boxes sit at x=40, ten pixels right of the master checkbox, and are
            // stacked 20 pixels apart.
            this._cbAllowCashierOverride.Location     = new System.Drawing.Point(40, 65);
            this._cbAllowCashierOverride.Text         = "Allow Cashier Override";
            this._cbAllowCashierOverride.Size         = new System.Drawing.Size(50, 14);
            this._cbAllowCashierOverride.TabIndex     = 2;
            this._cbAllowCashierOverride.Name         = "cbAllowCashierOverride";
            this._cbAllowCashierOverride.AutoSize     = true;

            _page.Controls.Add(_cbAllowCashierOverride);

            this._cbAllowManagerOverride             = new System.Windows.Forms.CheckBox();
            this._cbAllowManagerOverride.Location    = new System.Drawing.Point(40, 85);
            this._cbAllowManagerOverride.Text        = "Allow Manager Override";
            this._cbAllowManagerOverride.Size        = new System.Drawing.Size(27, 14);
            this._cbAllowManagerOverride.TabIndex    = 3;
            this._cbAllowManagerOverride.Name        = "cbAllowManagerOverride";
            this._cbAllowManagerOverride.AutoSize    = true;

            _page.Controls.Add(_cbAllowManagerOverride);

            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        /// <summary>
        /// Both overrides follow the master checkbox. Their Checked values are left as they are, so
        /// ticking auto-registration again shows whatever was ticked before.
        /// </summary>
        private void _cbEnableAutoRegistration_CheckedChanged(object sender, EventArgs e)
        {
            _cbAllowCashierOverride.Enabled = _cbEnableAutoRegistration.Checked;
            _cbAllowManagerOverride.Enabled = _cbEnableAutoRegistration.Checked;
        }

        public void LoadPage()
        {
            _cbEnableAutoRegistration.Checked   = RMSConnectorSettings.Current.EnableEmailAutoRegistration;
            _cbAllowCashierOverride.Checked     = RMSConnectorSettings.Current.CashierOverrideEmailAutoRegistration;
            _cbAllowManagerOverride.Checked     = RMSConnectorSettings.Current.ManagerOverrideEmailAutoRegistration;
            // Set explicitly because CheckedChanged does not fire when the loaded value equals the
            // current one, such as a stored false on a freshly created, unchecked box.
            _cbAllowCashierOverride.Enabled     = _cbEnableAutoRegistration.Checked;
            _cbAllowManagerOverride.Enabled     = _cbEnableAutoRegistration.Checked;
        }

        /// <summary>
        /// Writes all three flags, including the values of override boxes that are disabled, then
        /// adds the shared settings object to the list; it always returns true.
        /// </summary>
        public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            RMSConnectorSettings.Current.EnableEmailAutoRegistration        = _cbEnableAutoRegistration.Checked;
            RMSConnectorSettings.Current.CashierOverrideEmailAutoRegistration   = _cbAllowCashierOverride.Checked;
            RMSConnectorSettings.Current.ManagerOverrideEmailAutoRegistration   = _cbAllowManagerOverride.Checked;
            settings.AddSettings(RMSConnectorSettings.Current);

            return true;
        }
    }
}
