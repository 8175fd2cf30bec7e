/*
 * Builds a Quantity Limits tab with two checkboxes that allow cashiers and managers to override
 * quantity limits, loaded from and saved to RMSConnectorSettings.Current. CreatePage must come
 * first, because LoadPage and ProcessOK use the controls it creates. There is no master checkbox
 * here, so both boxes stay enabled, are aligned at x=30 and are set independently.
 */
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("QuantityLimit", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class QuantityLimitTab
    {
        private IConfiguration _config;

        private TabPage _page;
        private CheckBox _cbAllowCashierOverride;
        private CheckBox _cbAllowManagerOverride;
        
        public QuantityLimitTab(IConfiguration config)
        {
            _config = config;
        }
        
        public System.Windows.Forms.TabPage CreatePage()
        {
            _page = new TabPage();
            // Layout waits until both checkboxes are added, then runs once.
            _page.SuspendLayout();

            _page.Text     = "Quantity Limits";
            _page.Location = new System.Drawing.Point(4, 23);
            _page.Padding  = new System.Windows.Forms.Padding(3);
            _page.Size     = new System.Drawing.Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name     = "QuantityLimits";

            this._cbAllowCashierOverride             = new System.Windows.Forms.CheckBox();
            this._cbAllowCashierOverride.Location    = new System.Drawing.Point(30, 45);
            this._cbAllowCashierOverride.Text        = "Allow Cashier Override";
            this._cbAllowCashierOverride.Size        = new System.Drawing.Size(50, 14);
            // Only the relative order of TabIndex 2 and 3 matters, so the cashier box is reached
            // before the manager box.
            this._cbAllowCashierOverride.TabIndex    = 2;
            this._cbAllowCashierOverride.Name        = "cbAllowCashierOverride";
            // With AutoSize on, the checkbox fits its text and the Size set above does not cut off
            // the label.
            this._cbAllowCashierOverride.AutoSize    = true;

            _page.Controls.Add(_cbAllowCashierOverride);

            this._cbAllowManagerOverride             = new System.Windows.Forms.CheckBox();
            this._cbAllowManagerOverride.Location    = new System.Drawing.Point(30, 65);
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
        /// Sets both boxes straight from the stored flags; there are no event handlers, so nothing
        /// else changes.
        /// </summary>
        public void LoadPage()
        {
            _cbAllowCashierOverride.Checked     = RMSConnectorSettings.Current.CashierOverrideQuantityLimits;
            _cbAllowManagerOverride.Checked     = RMSConnectorSettings.Current.ManagerOverrideQuantityLimits;
        }

        /// <summary>
        /// Saves both flags to the shared object, adds it to the list and always returns true.
        /// </summary>
        public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            RMSConnectorSettings.Current.CashierOverrideQuantityLimits   = _cbAllowCashierOverride.Checked;
            RMSConnectorSettings.Current.ManagerOverrideQuantityLimits   = _cbAllowManagerOverride.Checked;
            settings.AddSettings(RMSConnectorSettings.Current);

            return true;
        }
    }
}
