/*
 * Builds a settings tab with checkboxes for email auto-registration and its cashier and manager
 * overrides, and moves their states to and from ConnectorSettings.Current. CreatePage must run
 * before LoadPage or ValidateOK, because those read the checkbox fields it assigns. LoadPage
 * copies stored values into the boxes. ValidateOK writes the boxes back into the in-memory
 * settings, after which ProcessOK saves them and ProcessCancel reloads the stored ones. The
 * override boxes are enabled only while the main box is checked.
 */
using System;
using System.Windows.Forms;
using LorlaVel.VSFramework;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector
{
    [ExtensionConfigPage("EmailRegistration", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class EmailRegistrationTab
    {
        IConfiguration _config;

        TabPage _page;
        CheckBox _cbEnableAutoRegistration;
        CheckBox _cbAllowCashierOverride;
        CheckBox _cbAllowManagerOverride;
        CheckBox _cbDisplayButtonOnPOS;

        public EmailRegistrationTab(IConfiguration config)
        {
            _config = config;
        }

        public TabPage CreatePage()
        {
            _page = new TabPage();
            _page.SuspendLayout();
            
            _page.Text = "Email Registration";
            _page.Location = new System.Drawing.Point(4, 23);
            _page.Padding = new Padding(3);
            _page.Size = new System.Drawing.Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name = "tabEmailRegistration";
            
            _cbEnableAutoRegistration = new CheckBox();
            _cbEnableAutoRegistration.Location = new System.Drawing.Point(30, 45);
            _cbEnableAutoRegistration.Text = "Enable Email Auto-Registration";
            _cbEnableAutoRegistration.Size = new System.Drawing.Size(50, 14);
            _cbEnableAutoRegistration.TabIndex = 0;
            _cbEnableAutoRegistration.Name = "cbEnableAutoRegistration";
            _cbEnableAutoRegistration.AutoSize = true;
            // Hooked up here, before LoadPage runs, so setting Checked in LoadPage fires this
            // handler whenever the stored value differs from the box's current state.
            _cbEnableAutoRegistration.CheckedChanged += new EventHandler(_cbEnableAutoRegistration_CheckedChanged);
            _page.Controls.Add(_cbEnableAutoRegistration);
            
            _cbAllowCashierOverride = new CheckBox();
            _cbAllowCashierOverride.Location = new System.Drawing.Point(40, 65);
            _cbAllowCashierOverride.Text = "Allow Cashier Override";
            _cbAllowCashierOverride.Size = new System.Drawing.Size(50, 14);
            _cbAllowCashierOverride.TabIndex = 2;
            _cbAllowCashierOverride.Name = "cbAllowCashierOverride";
            _cbAllowCashierOverride.AutoSize = true;
            _page.Controls.Add(_cbAllowCashierOverride);

            _cbAllowManagerOverride = new CheckBox();
            _cbAllowManagerOverride.Location = new System.Drawing.Point(40, 85);
            _cbAllowManagerOverride.Text = "Allow Manager Override";
            _cbAllowManagerOverride.Size = new System.Drawing.Size(27, 14);
            _cbAllowManagerOverride.TabIndex = 3;
            _cbAllowManagerOverride.Name = "cbAllowManagerOverride";
            _cbAllowManagerOverride.AutoSize = true;
            _page.Controls.Add(_cbAllowManagerOverride);

            // Layout is suspended while the controls are added, then applied once here instead of
            // after each addition.
            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        void _cbEnableAutoRegistration_CheckedChanged(object sender, EventArgs e)
        {
            // Disabling an override does not clear its check mark, so ValidateOK still stores a
            // checked override even when auto-registration is off.
            _cbAllowCashierOverride.Enabled = _cbEnableAutoRegistration.Checked;
            _cbAllowManagerOverride.Enabled = _cbEnableAutoRegistration.Checked;
        }

        public void LoadPage()
        {
            _cbEnableAutoRegistration.Checked = ConnectorSettings.Current.EnableEmailAutoRegistration;
            _cbAllowCashierOverride.Checked = ConnectorSettings.Current.CashierOverrideEmailAutoRegistration;
            _cbAllowManagerOverride.Checked = ConnectorSettings.Current.ManagerOverrideEmailAutoRegistration;
            // CheckedChanged fires only on a change of value. If the stored flag is false and the
            // box starts unchecked, the handler never runs, so the enabled state is set here
            // directly.
            _cbAllowCashierOverride.Enabled = _cbEnableAutoRegistration.Checked;
            _cbAllowManagerOverride.Enabled = _cbEnableAutoRegistration.Checked;
        }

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
            // These lines change only the in-memory settings. Nothing is persisted until ProcessOK
            // calls Save.
            ConnectorSettings.Current.EnableEmailAutoRegistration = _cbEnableAutoRegistration.Checked;
            ConnectorSettings.Current.CashierOverrideEmailAutoRegistration = _cbAllowCashierOverride.Checked;
            ConnectorSettings.Current.ManagerOverrideEmailAutoRegistration = _cbAllowManagerOverride.Checked;
            return true;
        }

        public void ProcessCancel()
        {
            // Reloading discards any values ValidateOK already wrote into the shared settings
            // object.
            ConnectorSettings.Current.Load();
        }

        public bool ProcessOK()
        {
            ConnectorSettings.Current.Save();
            return true;
        }

    }
}
