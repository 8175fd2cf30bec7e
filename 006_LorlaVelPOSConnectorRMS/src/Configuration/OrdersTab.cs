/*
 * Builds an Orders tab with one checkbox for pickup order creation, loads it from
 * RMSConnectorSettings.Current and writes it back on OK; CreatePage must run first so that the
 * checkbox exists.
 */
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("Orders", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class OrdersTab
    {
        private IConfiguration _config;

        private TabPage _page;
        private CheckBox _cbAllowPickupOrders;

        public OrdersTab(IConfiguration config)
        {
            _config = config;
        }
        
        public System.Windows.Forms.TabPage CreatePage()
        {
            _page = new TabPage();
            _page.SuspendLayout();

            _page.Text     = "Orders";
            _page.Location = new System.Drawing.Point(4, 23);
            _page.Padding  = new System.Windows.Forms.Padding(3);
            _page.Size     = new System.Drawing.Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name     = "tabOrders";

            this._cbAllowPickupOrders = new System.Windows.Forms.CheckBox();
            this._cbAllowPickupOrders.Location  = new System.Drawing.Point(30, 45);
            this._cbAllowPickupOrders.Text      = "Allow pickup order creation";
            this._cbAllowPickupOrders.Size      = new System.Drawing.Size(50, 14);
            this._cbAllowPickupOrders.TabIndex  = 0;
            this._cbAllowPickupOrders.Name      = "cbAllowPickupOrders";
            // AutoSize lets the checkbox grow past the 50 by 14 Size set above, so the whole label
            // shows.
            this._cbAllowPickupOrders.AutoSize  = true;

            _page.Controls.Add(_cbAllowPickupOrders);
            // Layout resumes only after the checkbox is added, which gives a single layout pass.
            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        public void LoadPage()
        {
            // Shows the stored flag; no event handler is attached, so nothing else changes.
            _cbAllowPickupOrders.Checked = RMSConnectorSettings.Current.AllowPickupOrderCreation;

        }

        /// <summary>
        /// Copies the checkbox state into the shared settings object, adds that object to the list
        /// and always returns true.
        /// </summary>
        public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            RMSConnectorSettings.Current.AllowPickupOrderCreation = _cbAllowPickupOrders.Checked;
            settings.AddSettings(RMSConnectorSettings.Current);

            return true;
        }
    }
}
