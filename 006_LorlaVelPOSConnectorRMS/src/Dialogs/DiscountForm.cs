/*
 * Shows a cashier the loyalty result of a calculated cart in four read-only panels: sale prices,
 * discounts, loyalty accrual or use, and coupons. The result comes back through DialogResult.
 * CalculatedCart must be set before the form is shown, because the Load handler reads it straight
 * away. OK confirms and Cancel abandons. The Coupons and Exclude sub-dialogs close this form with
 * Retry when they change something, so the caller gets a third outcome. Preview only displays. OK
 * stays disabled while the cart has an order-level discount together with a gift card line.
 */
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
    public class DiscountForm : Form
    {
        /// <summary>
        /// Supplies the device settings (loyalty labels and gift card lookup codes) and is passed
        /// to every child dialog this form opens.
        /// </summary>
        readonly ILoyaltyClient _client;

        private System.ComponentModel.IContainer components;
        internal GroupBox GroupBox4;
        internal TextBox tbPricing;
        internal Button btnExclude;
        internal Button btnPreview;
        internal GroupBox GroupBox3;
        internal TextBox tbLoyalty;
        internal Button btnApplyCoupon;
        internal GroupBox GroupBox2;
        internal TextBox tbAppliedCoupons;
        internal GroupBox GroupBox1;
        internal TextBox tbDiscount;
        internal Button btnCancel;
        internal Button btnOK;

        public DiscountForm(ILoyaltyClient client)
        {
            Guard.NotNull(client, "client");
            _client = client;

            //Needed for Designer support
            InitializeComponent();
        }

        public bool IsManager { get; set; }
        /// <summary>
        /// Can only be set from outside. Load and every button handler dereference it without a
        /// null check, so it must be assigned before ShowDialog.
        /// </summary>
        public CalculatedCart CalculatedCart { private get; set; }
        public bool CustomerExists { get; set; }
        /// <summary>
        /// When true, Load can close the form with OK before the cashier sees it (see
        /// ShowDiscounts).
        /// </summary>
        public bool AutomatedProcessing { private get; set; }
        /// <summary>
        /// The gift card check runs even after ShowDiscounts has closed the form. That early close
        /// only happens when there is no conflict, so the check then returns true without showing a
        /// message.
        /// </summary>
        private void DiscountForm_Load(object sender, EventArgs e)
        {
            ShowDiscounts();
            if (CheckForOrderDiscountsWithGiftCards())
                btnOK.Enabled = true;
            else
                btnOK.Enabled = false;
        }

        private void ShowDiscounts()
        {
            // In automated mode a sale with no loyalty activity closes at once with OK, so the
            // cashier never sees the dialog, unless an order-level discount is combined with a gift
            // card line. Every other case shows the summary for review.
            if (AutomatedProcessing && !LoyaltyEventsOccured(CalculatedCart.LoyaltySummary) && !HasOrderDiscountWithGiftCards())
            {
                DialogResult = DialogResult.OK;
                Close();
                return;
            }

            // Each builder collects the lines for one panel. A builder still empty after its loop
            // gets a placeholder sentence further down.
            StringBuilder prices = new StringBuilder();
            StringBuilder discounts = new StringBuilder();
            StringBuilder loyalty = new StringBuilder();
            StringBuilder coupons = new StringBuilder();

            foreach (CartPrice price in CalculatedCart.LoyaltySummary.AppliedPrices)
                prices.AppendLine("Applied Price: " + price.Name + " (" + price.Code + ")");
            foreach (CartDiscount discount in CalculatedCart.LoyaltySummary.AppliedDiscounts)
                discounts.AppendLine("Applied Discount: " + discount.Name + " (" + discount.Code + ")");
            foreach (CartCoupon coupon in CalculatedCart.LoyaltySummary.AppliedCoupons)
            {
                // A redeemed coupon "X" with message "M" produces "Applied: X - M". With a blank
                // message, the line ends right after the name.
                coupons.Append((coupon.Redeemed ? "Applied: " : "Not Applied:") + coupon.DisplayName);
                coupons.AppendLine(string.IsNullOrWhiteSpace(coupon.Message) ? "" : " - " + coupon.Message);
            }
            // The placeholders and all four text box assignments happen only inside this block.
            if (_client != null)
            {
                if (CalculatedCart.LoyaltySummary.LoyaltyPointsAccrued != 0)
                    loyalty.AppendLine(string.Format("Will accrue {0} {1}",
                        CalculatedCart.LoyaltySummary.LoyaltyPointsAccrued, _client.DeviceSettings.LoyaltyPointsLabel));
                // LoyaltyPointsUsed is negated for display, so a value of -50 prints as "Will use
                // 50" followed by the points label.
                if (CalculatedCart.LoyaltySummary.LoyaltyPointsUsed != 0)
                    loyalty.AppendLine(string.Format("Will use {0} {1}",
                        -CalculatedCart.LoyaltySummary.LoyaltyPointsUsed, _client.DeviceSettings.LoyaltyPointsLabel));
                if (CalculatedCart.LoyaltySummary.LoyaltyCurrencyAccrued != 0)
                    loyalty.AppendLine(string.Format("Will accrue {0:C} {1}",
                        CalculatedCart.LoyaltySummary.LoyaltyCurrencyAccrued, _client.DeviceSettings.LoyaltyCurrencyLabel));
                // AwardedCoupons may be null and is then treated as empty. A quantity of 1 adds
                // nothing, while 3 appends " (Quantity: 3)".
                foreach (var coupon in CalculatedCart.LoyaltySummary.AwardedCoupons ?? Enumerable.Empty<CouponAccrual>())
                    loyalty.AppendLine("Will accrue coupon " + coupon.DisplayName
                        + (coupon.Quantity == 1 ? "" : String.Format(" (Quantity: {0})", coupon.Quantity)));
                if (coupons.Length == 0)
                    coupons.AppendLine("No coupons have been applied");
                if (discounts.Length == 0)
                    discounts.AppendLine("No discounts are available.");
                if (prices.Length == 0)
                    prices.AppendLine("No sale prices are available.");
                if (loyalty.Length == 0)
                    loyalty.AppendLine("No loyalty accrual or usage.");
                // These assignments replace the placeholder texts set in InitializeComponent,
                // which are worded differently.
                tbPricing.Text = prices.ToString();
                tbDiscount.Text = discounts.ToString();
                tbLoyalty.Text = loyalty.ToString();
                tbAppliedCoupons.Text = coupons.ToString();
            }
        }

        /// <summary>
        /// Returns true as soon as any of the six checks finds a nonzero amount or a non-empty
        /// list. An all-zero, all-empty summary returns false and counts as no loyalty activity.
        /// </summary>
        private bool LoyaltyEventsOccured(TransactionLoyaltySummary loyaltySummary)
        {
            if (loyaltySummary.LoyaltyPointsAccrued != 0)
                return true;
            if (loyaltySummary.LoyaltyCurrencyAccrued != 0)
                return true;
            if (loyaltySummary.LoyaltyPointsUsed != 0)
                return true;
            if (loyaltySummary.AppliedDiscounts.Count != 0)
                return true;
            if (loyaltySummary.AppliedPrices.Count != 0)
                return true;
            if (loyaltySummary.AppliedCoupons.Count != 0)
                return true;
            return false;
        }

        /// <summary>
        /// Returns true when there is no conflict. Otherwise it shows a modal error owned by this
        /// form and returns false, which makes Load disable OK. Cancel, Exclude and Coupons stay
        /// usable to resolve the conflict.
        /// </summary>
        private bool CheckForOrderDiscountsWithGiftCards()
        {
            if (!HasOrderDiscountWithGiftCards())
                return true;

            MessageBox.Show(this, "Order level discounts are not supported when activating or incrementing gift cards.  Please exclude all order level discounts or remove the gift card sales from the transaction before tendering.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Error);

            return false;
        }

        /// <summary>
        /// An order-level discount together with a gift card line. A cart without an order-level
        /// discount is always allowed, whatever its lines are.
        /// </summary>
        private bool HasOrderDiscountWithGiftCards()
        {
            // The && short-circuits, so the lines are scanned only when the cart discount is
            // nonzero. One matching line is enough.
            return CalculatedCart.Cart.Discount != 0 && CalculatedCart.Cart.Lines.Any(l => IsGiftCardProduct(l.ProductCode));
        }

        /// <summary>
        /// Prefix match that ignores case: with an activate code "GC", the lookup code "gc100"
        /// matches. A code that is null, or whose DeviceSettings is null, is skipped.
        /// </summary>
        private bool IsGiftCardProduct(string lookupCode)
        {
            string activateCode = _client.DeviceSettings?.GiftCardActivateLookupCode;
            if (activateCode != null && lookupCode.StartsWith(activateCode, StringComparison.InvariantCultureIgnoreCase))
                return true;
            string incrementCode = _client.DeviceSettings?.GiftCardIncrementLookupCode;
            if (incrementCode != null && lookupCode.StartsWith(incrementCode, StringComparison.InvariantCultureIgnoreCase))
                return true;
            return false;
        }

        /// <summary>
        /// The child dialog gets the manager flag. If it reports a change, this form ends with
        /// Retry; otherwise it stays open.
        /// </summary>
        private void btnApplyCoupon_Click(object sender, EventArgs e)
        {
            using (ApplyCoupons dialog = new ApplyCoupons(_client))
            {
                dialog.IsManager = IsManager;
                dialog.ShowDialog(this);
                if (dialog.Changed)
                {
                    DialogResult = DialogResult.Retry;
                    Close();
                }
            }
        }

        /// <summary>
        /// Passes the same CalculatedCart to the preview. Its result is ignored, so this form stays
        /// open.
        /// </summary>
        private void btnPreview_Click(object sender, EventArgs e)
        {
            using (TransactionPreviewForm dialog = new TransactionPreviewForm(_client))
            {
                dialog.CalculatedCart = CalculatedCart;
                dialog.ShowDialog(this);
            }
        }

        /// <summary>
        /// Only an OK result from the exclusion dialog ends this form, with Retry. Any other result
        /// leaves it open.
        /// </summary>
        private void btnExclude_Click(object sender, EventArgs e)
        {
            using (ExcludeDiscountsForm excludeDiscountsForm = new ExcludeDiscountsForm(_client))
            {
                excludeDiscountsForm.CurrentCart = CalculatedCart;
                if (excludeDiscountsForm.ShowDialog(this) == DialogResult.OK)
                {
                    DialogResult = DialogResult.Retry;
                    Close();
                }
            }
        }

        /// <summary>
        /// Releases the designer component container along with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// OK and Cancel close the modal form through their DialogResult properties, and Esc maps
        /// to Cancel. ControlBox is false, so the title bar offers no other way to close the form.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DiscountForm));
            this.GroupBox4 = new GroupBox();
            this.tbPricing = new TextBox();
            this.btnExclude = new Button();
            this.btnPreview = new Button();
            this.GroupBox3 = new GroupBox();
            this.tbLoyalty = new TextBox();
            this.btnApplyCoupon = new Button();
            this.GroupBox2 = new GroupBox();
            this.tbAppliedCoupons = new TextBox();
            this.GroupBox1 = new GroupBox();
            this.tbDiscount = new TextBox();
            this.btnCancel = new Button();
            this.btnOK = new Button();
            this.GroupBox4.SuspendLayout();
            this.GroupBox3.SuspendLayout();
            this.GroupBox2.SuspendLayout();
            this.GroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // GroupBox4
            // 
            this.GroupBox4.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.GroupBox4.Controls.Add(this.tbPricing);
            this.GroupBox4.Location = new System.Drawing.Point(11, 10);
            this.GroupBox4.Name = "GroupBox4";
            this.GroupBox4.Size = new System.Drawing.Size(477, 124);
            this.GroupBox4.TabIndex = 20;
            this.GroupBox4.TabStop = false;
            this.GroupBox4.Text = "Pricing";
            // 
            // tbPricing
            // 
            this.tbPricing.AcceptsReturn = true;
            this.tbPricing.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.tbPricing.BorderStyle = BorderStyle.None;
            this.tbPricing.Location = new System.Drawing.Point(14, 21);
            this.tbPricing.Multiline = true;
            this.tbPricing.Name = "tbPricing";
            this.tbPricing.ReadOnly = true;
            this.tbPricing.Size = new System.Drawing.Size(447, 97);
            this.tbPricing.TabIndex = 4;
            this.tbPricing.TabStop = false;
            this.tbPricing.Text = "No sale prices are available.";
            // 
            // btnExclude
            // 
            this.btnExclude.Location = new System.Drawing.Point(504, 157);
            this.btnExclude.Name = "btnExclude";
            this.btnExclude.Size = new System.Drawing.Size(97, 30);
            this.btnExclude.TabIndex = 19;
            this.btnExclude.Text = "E&xclude...";
            this.btnExclude.UseVisualStyleBackColor = true;
            this.btnExclude.Click += new EventHandler(this.btnExclude_Click);
            // 
            // btnPreview
            // 
            this.btnPreview.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnPreview.Location = new System.Drawing.Point(504, 82);
            this.btnPreview.Name = "btnPreview";
            this.btnPreview.Size = new System.Drawing.Size(97, 30);
            this.btnPreview.TabIndex = 18;
            this.btnPreview.Text = "&Preview...";
            this.btnPreview.UseVisualStyleBackColor = true;
            this.btnPreview.Click += new EventHandler(this.btnPreview_Click);
            // 
            // GroupBox3
            // 
            this.GroupBox3.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.GroupBox3.Controls.Add(this.tbLoyalty);
            this.GroupBox3.Location = new System.Drawing.Point(12, 262);
            this.GroupBox3.Name = "GroupBox3";
            this.GroupBox3.Size = new System.Drawing.Size(477, 124);
            this.GroupBox3.TabIndex = 17;
            this.GroupBox3.TabStop = false;
            this.GroupBox3.Text = "Loyalty Accrual";
            // 
            // tbLoyalty
            // 
            this.tbLoyalty.AcceptsReturn = true;
            this.tbLoyalty.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.tbLoyalty.BorderStyle = BorderStyle.None;
            this.tbLoyalty.Location = new System.Drawing.Point(14, 21);
            this.tbLoyalty.Multiline = true;
            this.tbLoyalty.Name = "tbLoyalty";
            this.tbLoyalty.ReadOnly = true;
            this.tbLoyalty.Size = new System.Drawing.Size(447, 97);
            this.tbLoyalty.TabIndex = 4;
            this.tbLoyalty.TabStop = false;
            this.tbLoyalty.Text = "No loyalty accrual awards available";
            // 
            // btnApplyCoupon
            // 
            this.btnApplyCoupon.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnApplyCoupon.Location = new System.Drawing.Point(504, 120);
            this.btnApplyCoupon.Name = "btnApplyCoupon";
            this.btnApplyCoupon.Size = new System.Drawing.Size(97, 31);
            this.btnApplyCoupon.TabIndex = 13;
            this.btnApplyCoupon.Text = "Co&upons...";
            this.btnApplyCoupon.UseVisualStyleBackColor = true;
            this.btnApplyCoupon.Click += new EventHandler(this.btnApplyCoupon_Click);
            // 
            // GroupBox2
            // 
            this.GroupBox2.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.GroupBox2.Controls.Add(this.tbAppliedCoupons);
            this.GroupBox2.Location = new System.Drawing.Point(13, 388);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(477, 124);
            this.GroupBox2.TabIndex = 16;
            this.GroupBox2.TabStop = false;
            this.GroupBox2.Text = "Applied Coupons";
            // 
            // tbAppliedCoupons
            // 
            this.tbAppliedCoupons.AcceptsReturn = true;
            this.tbAppliedCoupons.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.tbAppliedCoupons.BorderStyle = BorderStyle.None;
            this.tbAppliedCoupons.Location = new System.Drawing.Point(14, 21);
            this.tbAppliedCoupons.Multiline = true;
            this.tbAppliedCoupons.Name = "tbAppliedCoupons";
            this.tbAppliedCoupons.ReadOnly = true;
            this.tbAppliedCoupons.Size = new System.Drawing.Size(446, 97);
            this.tbAppliedCoupons.TabIndex = 7;
            this.tbAppliedCoupons.TabStop = false;
            this.tbAppliedCoupons.Text = "No coupons have been applied";
            // 
            // GroupBox1
            // 
            this.GroupBox1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.GroupBox1.Controls.Add(this.tbDiscount);
            this.GroupBox1.Location = new System.Drawing.Point(11, 136);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(477, 124);
            this.GroupBox1.TabIndex = 15;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "Discounts";
            // 
            // tbDiscount
            // 
            this.tbDiscount.AcceptsReturn = true;
            this.tbDiscount.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.tbDiscount.BorderStyle = BorderStyle.None;
            this.tbDiscount.Location = new System.Drawing.Point(15, 21);
            this.tbDiscount.Multiline = true;
            this.tbDiscount.Name = "tbDiscount";
            this.tbDiscount.ReadOnly = true;
            this.tbDiscount.Size = new System.Drawing.Size(447, 97);
            this.tbDiscount.TabIndex = 4;
            this.tbDiscount.TabStop = false;
            this.tbDiscount.Text = "No discounts available";
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(504, 46);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(97, 30);
            this.btnCancel.TabIndex = 14;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(504, 10);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(97, 30);
            this.btnOK.TabIndex = 12;
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // DiscountForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(612, 522);
            this.ControlBox = false;
            this.Controls.Add(this.GroupBox4);
            this.Controls.Add(this.btnExclude);
            this.Controls.Add(this.btnPreview);
            this.Controls.Add(this.GroupBox3);
            this.Controls.Add(this.btnApplyCoupon);
            this.Controls.Add(this.GroupBox2);
            this.Controls.Add(this.GroupBox1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Font = new System.Drawing.Font("Tahoma", 9F);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DiscountForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "lorlaVel Loyalty Discounts";
            this.Load += new EventHandler(this.DiscountForm_Load);
            this.GroupBox4.ResumeLayout(false);
            this.GroupBox4.PerformLayout();
            this.GroupBox3.ResumeLayout(false);
            this.GroupBox3.PerformLayout();
            this.GroupBox2.ResumeLayout(false);
            this.GroupBox2.PerformLayout();
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
