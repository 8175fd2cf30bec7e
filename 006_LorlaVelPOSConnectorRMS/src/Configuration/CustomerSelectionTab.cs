/*
 * Builds a settings tab with two checkboxes for automatic customer selection, fills them from
 * RMSConnectorSettings.Current, and writes them back when the dialog is confirmed. CreatePage has
 * to run first, since it creates the controls that LoadPage and ProcessOK read and write. The
 * second checkbox depends on the first: it is enabled only while the first is checked. The
 * CheckedChanged handler keeps the two in step as the user clicks, and LoadPage sets the state
 * directly after loading.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("CustomerSelection", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class CustomerSelectionTab
    {
        private IConfiguration _config;

        private TabPage _page;
        private CheckBox _cbEnableAutoCustomerSelection;
        private CheckBox _cbRequireCustomerSelection;

        public CustomerSelectionTab(IConfiguration config)
        {
            _config = config;
        }
        
        public System.Windows.Forms.TabPage CreatePage()
        {
            _page = new TabPage();
            // Layout is suspended while the controls are added, then resumed with a single
            // PerformLayout pass at the end, so the page is laid out once instead of after each
            // Add.
            _page.SuspendLayout();

            _page.Text     = "Customer Selection";
            _page.Location = new System.Drawing.Point(4, 23);
            _page.Padding  = new System.Windows.Forms.Padding(3);
            _page.Size     = new System.Drawing.Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name     = "tabCustomerSelection";

            this._cbEnableAutoCustomerSelection           = new System.Windows.Forms.CheckBox();
            this._cbEnableAutoCustomerSelection.Location  = new System.Drawing.Point(30, 45);
            this._cbEnableAutoCustomerSelection.Text      = "Enable Auto Customer Selection";
            // AutoSize is turned on below, so the checkbox sizes itself to its text and this Size
            // does not limit it.
            this._cbEnableAutoCustomerSelection.Size      = new System.Drawing.Size(50, 14);
            this._cbEnableAutoCustomerSelection.TabIndex  = 0;
            this._cbEnableAutoCustomerSelection.Name      = "cbEnableAutoCustomerSelection";
            this._cbEnableAutoCustomerSelection.AutoSize  = true;
            this._cbEnableAutoCustomerSelection.CheckedChanged += new System.EventHandler(this._cbEnableAutoCustomerSelection_CheckedChanged);

            _page.Controls.Add(_cbEnableAutoCustomerSelection);

            this._cbRequireCustomerSelection           = new System.Windows.Forms.CheckBox();
            // Placed ten pixels to the right of the checkbox above to show that it depends on it.
            this._cbRequireCustomerSelection.Location  = new System.Drawing.Point(40, 65);
            this._cbRequireCustomerSelection.Text      = "Require customer selection";
            this._cbRequireCustomerSelection.Size      = new System.Drawing.Size(50, 14);
            this._cbRequireCustomerSelection.TabIndex  = 2;
            this._cbRequireCustomerSelection.Name      = "cbRequireCustomerSelection";
            this._cbRequireCustomerSelection.AutoSize  = true;

            _page.Controls.Add(_cbRequireCustomerSelection);

            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        /// <summary>
        /// Runs on every change of the first checkbox, including a change made by LoadPage. It
        /// greys out the dependent checkbox while auto selection is off, but keeps that box's
        /// Checked value rather than clearing it.
        /// </summary>
        private void _cbEnableAutoCustomerSelection_CheckedChanged(object sender, EventArgs e)
        {
            _cbRequireCustomerSelection.Enabled = _cbEnableAutoCustomerSelection.Checked;
        }

        public void LoadPage()
        {
            _cbEnableAutoCustomerSelection.Checked  = RMSConnectorSettings.Current.ShowPOSConnectorOnInitializeTransaction;
            _cbRequireCustomerSelection.Checked     = RMSConnectorSettings.Current.RequirePOSConnectorCustomerOnTransaction;
            // CheckedChanged fires only when the value changes. A stored false leaves the checkbox
            // at its default false and raises no event, so without this line the dependent
            // checkbox would stay enabled.
            _cbRequireCustomerSelection.Enabled     = _cbEnableAutoCustomerSelection.Checked;
        }

        /// <summary>
        /// Always returns true; this tab has no check that could refuse the OK.
        /// </summary>
        public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            RMSConnectorSettings.Current.ShowPOSConnectorOnInitializeTransaction   = _cbEnableAutoCustomerSelection.Checked;
            RMSConnectorSettings.Current.RequirePOSConnectorCustomerOnTransaction  = _cbRequireCustomerSelection.Checked;
            // Both flags are written before the shared settings object goes into the list, and a
            // disabled dependent checkbox still saves its Checked value.
            settings.AddSettings(RMSConnectorSettings.Current);

            return true;
        }
    }
}
