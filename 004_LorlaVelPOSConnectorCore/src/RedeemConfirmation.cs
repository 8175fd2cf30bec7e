/*
 * Shows a redemption code and message read-only and reports which button closed the dialog. Both
 * redeem buttons return DialogResult.OK, so callers tell them apart by CloseOnSuccess.
 */
using System;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
    public partial class RedeemConfirmation : Form
    {
        public RedeemConfirmation()
        {
            InitializeComponent();
        }

        public CustomerDiscounts SuggestedDiscounts { get; set; }

        public string RedemptionCode
        {
            set
            {
                redemptionCodeTextBox.Text = value;
            }
        }

        public string Message
        {
            set
            {
                msgTextBox.Text = value;
            }
        }

        /// <summary>
        /// Set to true only by "Redeem and Close", which Enter also triggers as the accept button;
        /// otherwise it stays false.
        /// </summary>
        public bool CloseOnSuccess { get; private set; }

        private void RedeemConfirmation_Load(object sender, EventArgs e)
        {

        }

        private void RedeemAndCloseButton_Click(object sender, EventArgs e)
        {
            CloseOnSuccess = true;
        }
    }
}
