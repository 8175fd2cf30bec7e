/*
 * Builds the loyalty preferences tab: five independent checkboxes, plus a delay checkbox that
 * controls a seconds field, all bound to RMSConnectorSettings.Current. CreatePage creates every
 * control and must run before LoadPage and ProcessOK. LoadPage copies the stored flags and delay
 * into the controls. ProcessOK copies them back, converting the decimal spinner value to an int,
 * then hands the shared settings object to the list. The seconds field starts disabled and is
 * enabled only while the delay checkbox is ticked.
 */
using System;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("Loyalty Preferences", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class LoyaltyCalcTab
    {
        private IConfiguration _config;

        private TabPage _page;
        private CheckBox _cbDelaySubmission;
        private CheckBox _cbDisableAutoLoyaltyCalc;
        private CheckBox _cbHideCalcResults;
        private CheckBox _cbCancelDialogDelay;
        private Label _lblDelay;
        private NumericUpDown _numCancelDialogDelay;
        private CheckBox _cbVATEnabled;
        private CheckBox _cbDiscountWebExchangeTransaction;

        public LoyaltyCalcTab(IConfiguration config)
        {
            _config = config;
        }

        public System.Windows.Forms.TabPage CreatePage()
        {
            _page = new TabPage();
            // Layout is suspended so that adding the eight controls below causes a single layout
            // pass at the end.
            _page.SuspendLayout();

            _page.Text     = "Loyalty Preferences";
            _page.Location = new System.Drawing.Point(4, 23);
			_page.Padding  = new System.Windows.Forms.Padding(3);
            _page.Size     = new System.Drawing.Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name     = "tabLoyaltyPref";
            
			this._cbDisableAutoLoyaltyCalc = new System.Windows.Forms.CheckBox();
            this._cbDisableAutoLoyaltyCalc.Location = new System.Drawing.Point(30, 25);
            this._cbDisableAutoLoyaltyCalc.Text     = "Disable automatic loyalty calculations.";
            // AutoSize is off here, so this fixed 400 by 20 box is what holds the longer labels on
            // one line. The rows are placed 25 pixels apart, starting at y=25.
            this._cbDisableAutoLoyaltyCalc.Size     = new System.Drawing.Size(400, 20);
            this._cbDisableAutoLoyaltyCalc.TabIndex = 2;
            this._cbDisableAutoLoyaltyCalc.Name     = "cbDisableAutoLoyaltyCalc";
            this._cbDisableAutoLoyaltyCalc.AutoSize = false;
			
            _page.Controls.Add(_cbDisableAutoLoyaltyCalc);

            this._cbDelaySubmission = new System.Windows.Forms.CheckBox();
            this._cbDelaySubmission.Location = new System.Drawing.Point(30, 50);
            this._cbDelaySubmission.Text     = "Delay submission of transaction until Store Connector runs.";
            this._cbDelaySubmission.Size     = new System.Drawing.Size(400, 20);
            // With TabIndex 1, this box comes before the one above it (TabIndex 2) in keyboard
            // order, although it is drawn below it.
            this._cbDelaySubmission.TabIndex = 1;
            this._cbDelaySubmission.Name     = "cbDelaySubmission";
            this._cbDelaySubmission.AutoSize = false;

            _page.Controls.Add(_cbDelaySubmission);

            this._cbHideCalcResults = new System.Windows.Forms.CheckBox();
            this._cbHideCalcResults.Location = new System.Drawing.Point(30, 75);
            this._cbHideCalcResults.Text     = "Hide loyalty summary screen on Tender";
            this._cbHideCalcResults.Size     = new System.Drawing.Size(400, 20);
            this._cbHideCalcResults.TabIndex = 3;
            this._cbHideCalcResults.Name     = "cbHideCalcResults";
            this._cbHideCalcResults.AutoSize = false;

            _page.Controls.Add(_cbHideCalcResults);
			
            this._cbCancelDialogDelay = new System.Windows.Forms.CheckBox();
            this._cbCancelDialogDelay.Location = new System.Drawing.Point(30, 100);
            this._cbCancelDialogDelay.Text     = "Delay loyalty progress screen";
            this._cbCancelDialogDelay.Size     = new System.Drawing.Size(400, 20);
            this._cbCancelDialogDelay.TabIndex = 4;
            this._cbCancelDialogDelay.Name     = "lblCancelDialogDelay";
            this._cbCancelDialogDelay.AutoSize = false;
            // Wired to the handler that enables the seconds field; when LoadPage sets Checked to
            // true, that also triggers it.
            this._cbCancelDialogDelay.CheckedChanged += new System.EventHandler(this._cbCancelDialogDelay_CheckedChanged);

            _page.Controls.Add(_cbCancelDialogDelay);

            this._lblDelay = new System.Windows.Forms.Label();
            // The label sits indented under the delay checkbox at x=60, with the spinner to its
            // right at x=170.
            this._lblDelay.Location = new System.Drawing.Point(60, 125);
            this._lblDelay.Text     = "Seconds to Delay:";
            this._lblDelay.Size     = new System.Drawing.Size(100, 20);
            this._lblDelay.TabIndex = 5;
            this._lblDelay.Name     = "lblCancelDialogDelay";
            this._lblDelay.AutoSize = true;

            _page.Controls.Add(_lblDelay);

            this._numCancelDialogDelay = new System.Windows.Forms.NumericUpDown();
            this._numCancelDialogDelay.Location      = new System.Drawing.Point(170, 120);
            // The range is 0 to 60 whole seconds in steps of 1. Assigning a Value outside this
            // range throws ArgumentOutOfRangeException, which matters in LoadPage.
            this._numCancelDialogDelay.Minimum       = 0;
            this._numCancelDialogDelay.Maximum       = 60;
            this._numCancelDialogDelay.Size          = new System.Drawing.Size(25, 20);
            this._numCancelDialogDelay.Name          = "numCancelDialogDelay";
            this._numCancelDialogDelay.AutoSize      = true;
            this._numCancelDialogDelay.Increment     = 1;
            this._numCancelDialogDelay.DecimalPlaces = 0;
            // Starts disabled to match the delay checkbox's default unchecked state, so LoadPage
            // needs no explicit Enabled line. A stored false raises no event and the field stays
            // disabled; a stored true raises CheckedChanged and enables it.
            this._numCancelDialogDelay.Enabled       = false;
            this._numCancelDialogDelay.TabIndex      = 6;

            _page.Controls.Add(this._numCancelDialogDelay);

            this._cbVATEnabled = new System.Windows.Forms.CheckBox();
            this._cbVATEnabled.Location = new System.Drawing.Point(30, 150);
            this._cbVATEnabled.Text     = "VAT Enabled";
            this._cbVATEnabled.Size     = new System.Drawing.Size(400, 20);
            this._cbVATEnabled.TabIndex = 7;
            this._cbVATEnabled.Name     = "cbVATEnabled";
            this._cbVATEnabled.AutoSize = false;

            _page.Controls.Add(_cbVATEnabled);

            this._cbDiscountWebExchangeTransaction = new System.Windows.Forms.CheckBox();
            this._cbDiscountWebExchangeTransaction.Location = new System.Drawing.Point(30, 175);
            this._cbDiscountWebExchangeTransaction.Text     = "Enable discounting of 3rd party web orders";
            this._cbDiscountWebExchangeTransaction.Size     = new System.Drawing.Size(400, 20);
            this._cbDiscountWebExchangeTransaction.TabIndex = 8;
            this._cbDiscountWebExchangeTransaction.Name     = "cbDiscountWebExchangeTransaction";
            this._cbDiscountWebExchangeTransaction.AutoSize = false;

            _page.Controls.Add(_cbDiscountWebExchangeTransaction);

            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        /// <summary>
        /// Only toggles whether the seconds can be edited. The spinner keeps its value while
        /// disabled, and ProcessOK still saves that value.
        /// </summary>
        private void _cbCancelDialogDelay_CheckedChanged(object sender, EventArgs e)
        {
            _numCancelDialogDelay.Enabled = _cbCancelDialogDelay.Checked;
        }
        
        public void LoadPage()
        {
            this._cbDelaySubmission.Checked = RMSConnectorSettings.Current.DelayTransactionSubmission;
            this._cbDisableAutoLoyaltyCalc.Checked = RMSConnectorSettings.Current.DisableAutoLoyaltyCalc;
            this._cbHideCalcResults.Checked = RMSConnectorSettings.Current.HideLoyaltyCalculationResults;
            this._cbCancelDialogDelay.Checked = RMSConnectorSettings.Current.DelayLoyaltyCalculationCancelDialog;
            // The stored int is cast to decimal for the spinner. A stored value such as 90 lies
            // above the Maximum of 60, and the assignment throws instead of clamping.
            this._numCancelDialogDelay.Value = (Decimal)RMSConnectorSettings.Current.LoyaltyCalculationCancelDelayInSeconds;
            this._cbVATEnabled.Checked = RMSConnectorSettings.Current.VATEnabled;
            this._cbDiscountWebExchangeTransaction.Checked = RMSConnectorSettings.Current.DiscountWebExchangeTransactions;
        }

        public bool ProcessOK(LorlaVel.VSFramework.Configuration.SettingsList settings)
        {
            RMSConnectorSettings.Current.DisableAutoLoyaltyCalc = _cbDisableAutoLoyaltyCalc.Checked;
            RMSConnectorSettings.Current.DelayTransactionSubmission = _cbDelaySubmission.Checked;
            RMSConnectorSettings.Current.HideLoyaltyCalculationResults = _cbHideCalcResults.Checked;
            RMSConnectorSettings.Current.DelayLoyaltyCalculationCancelDialog = _cbCancelDialogDelay.Checked;
            // Convert.ToInt32 turns the decimal back into an int. With DecimalPlaces 0 and
            // Increment 1 the spinner yields whole numbers, so 15m becomes 15.
            RMSConnectorSettings.Current.LoyaltyCalculationCancelDelayInSeconds = Convert.ToInt32(_numCancelDialogDelay.Value);
            RMSConnectorSettings.Current.VATEnabled = _cbVATEnabled.Checked;
            RMSConnectorSettings.Current.DiscountWebExchangeTransactions = _cbDiscountWebExchangeTransaction.Checked;
            // All seven settings are written before the shared object is added to the list; the
            // method always returns true.
            settings.AddSettings(RMSConnectorSettings.Current);
            return true;
        }
    }
}
