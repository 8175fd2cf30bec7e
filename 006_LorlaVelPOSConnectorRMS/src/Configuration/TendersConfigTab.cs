/*
 * Builds a Tenders tab with two text boxes for the loyalty and gift card tender names, bound to
 * RMSConnectorSettings.Current. CreatePage builds the controls, LoadPage fills them, and ProcessOK
 * writes changed names back before adding the shared settings object to the list. As the user
 * types, each change asks the configuration host to update its buttons. EnableOK reports false
 * while either box is blank or only whitespace. ValidateConfiguration checks the stored names
 * rather than the text boxes.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("Tenders", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class TendersConfigTab
    {
        private IConfiguration _config;

        private TabPage _page;
        private System.Windows.Forms.Label _lblLoyaltyTenderName;
        private System.Windows.Forms.Label _lblGiftCardTenderName;
        private System.Windows.Forms.TextBox _txtLoyaltyTenderName;
        private System.Windows.Forms.TextBox _txtGiftCardTenderName;

        public TendersConfigTab(IConfiguration config)
        {
            _config = config;
        }

        public System.Windows.Forms.TabPage CreatePage()
        {
            _page = new TabPage();
            // All four controls are created before layout is suspended and before any of their
            // properties are set.
            this._lblLoyaltyTenderName = new System.Windows.Forms.Label();
			this._lblGiftCardTenderName = new System.Windows.Forms.Label();
			this._txtLoyaltyTenderName = new System.Windows.Forms.TextBox();
			this._txtGiftCardTenderName = new System.Windows.Forms.TextBox();
			_page.SuspendLayout();			
			_lblLoyaltyTenderName.Location = new System.Drawing.Point(28, 18);
			_lblLoyaltyTenderName.Name = "lblLoyaltyTenderName";
			_lblLoyaltyTenderName.Size = new System.Drawing.Size(150, 14);
			_lblLoyaltyTenderName.TabIndex = 0;
			_lblLoyaltyTenderName.Text = "Loyalty Tender Name";
			_txtLoyaltyTenderName.Location = new System.Drawing.Point(180, 15);
			_txtLoyaltyTenderName.Name = "txtLoyaltyTenderName";
			_txtLoyaltyTenderName.Size = new System.Drawing.Size(182, 22);
			_txtLoyaltyTenderName.TabIndex = 1;
			// Both text boxes share the same two handlers, so any edit triggers a button refresh
			// and entering either box selects its text.
			_txtLoyaltyTenderName.TextChanged += new System.EventHandler(this.txt_TextChanged);
			_txtLoyaltyTenderName.Enter += new System.EventHandler(this.txt_Enter);
			_lblGiftCardTenderName.Location = new System.Drawing.Point(28, 46);
			_lblGiftCardTenderName.Name = "lblDatabase";
			_lblGiftCardTenderName.Size = new System.Drawing.Size(150, 14);
			_lblGiftCardTenderName.TabIndex = 2;
			_lblGiftCardTenderName.Text = "Gift Card Tender Name";
			_txtGiftCardTenderName.Location = new System.Drawing.Point(180, 43);
			_txtGiftCardTenderName.Name = "txtDatabase";
			_txtGiftCardTenderName.Size = new System.Drawing.Size(182, 22);
			_txtGiftCardTenderName.TabIndex = 3;
			_txtGiftCardTenderName.TextChanged += new System.EventHandler(this.txt_TextChanged);
			_txtGiftCardTenderName.Enter += new System.EventHandler(this.txt_Enter);
            _page.Controls.Add(_lblLoyaltyTenderName);
			_page.Controls.Add(_txtLoyaltyTenderName);
			_page.Controls.Add(_lblGiftCardTenderName);
			_page.Controls.Add(_txtGiftCardTenderName);
            // The font is set on the page after the children are added; children without a font of
            // their own still take the page's Tahoma 9.75 point font.
            this._page.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._page.Padding = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this._page.Name = "tabDatabase";
            this._page.Text = "Tenders";
            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        public void LoadPage()
        {
            _txtLoyaltyTenderName.Text = RMSConnectorSettings.Current.LoyaltyTenderName;
            _txtGiftCardTenderName.Text = RMSConnectorSettings.Current.GiftCardTenderName;
        }

        public bool EnableOK()
        {
            // Trim makes whitespace-only names count as empty; for example, "   " gives length 0
            // and OK is not enabled.
            if (_txtLoyaltyTenderName.Text.Trim().Length == 0)
                return false;
            if (_txtGiftCardTenderName.Text.Trim().Length == 0)
                return false;
            return true;
        }

        public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            // The comparison ignores case, so a change of case alone keeps the stored text. Stored
            // "Loyalty" and typed "LOYALTY" compare equal, and the setting stays "Loyalty".
            if (!String.Equals(RMSConnectorSettings.Current.LoyaltyTenderName, _txtLoyaltyTenderName.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                RMSConnectorSettings.Current.LoyaltyTenderName = _txtLoyaltyTenderName.Text;
                //don't update here we are not actually connecting to anything. 
            }
            if (!String.Equals(RMSConnectorSettings.Current.GiftCardTenderName, _txtGiftCardTenderName.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                RMSConnectorSettings.Current.GiftCardTenderName = _txtGiftCardTenderName.Text;
                //don't update here we are not actually connecting to anything. 
            }
            // The settings object is added even when neither name changed; the method always
            // returns true.
            settings.AddSettings(RMSConnectorSettings.Current);
            return true;
        }
		
        private void txt_TextChanged(object sender, EventArgs e)
        {
            // Each keystroke in either box calls the host so it can refresh its button state.
            _config.UpdateButtonState();
        }

        /// <summary>
        /// Selects the whole text on entry so that typing replaces the old name. The cast relies on
        /// this handler being attached only to the two text boxes.
        /// </summary>
        private void txt_Enter(object sender, EventArgs e)
        {
            ((TextBox)sender).SelectAll();
        }
		
        /// <summary>
        /// Looks at the saved settings, not the text boxes, and fails if either name is null or
        /// empty. Unlike EnableOK it does not trim, so a name made only of spaces passes here.
        /// </summary>
        public bool ValidateConfiguration()
        {
            if (String.IsNullOrEmpty(RMSConnectorSettings.Current.GiftCardTenderName))
                return false;

            if (String.IsNullOrEmpty(RMSConnectorSettings.Current.LoyaltyTenderName))
                return false;

            return true;
        }
    }
}
