/*
 * Lets the user enter one coupon code and adds it to the client's current cart through the loyalty
 * service, blocking the UI thread until the call ends. Success sets Changed and closes with OK; a
 * failure shows a warning and keeps the dialog open for another try.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
  /// <summary>
  /// Adds a coupon code to the current cart. Changed tells the caller that the cart must be
  /// calculated again.
  /// </summary>
  public class ApplyCoupons : Form
  {
    private readonly ILoyaltyClient _client;

    internal Label lblCouponCode;
    internal TextBox txtCouponCode;
    internal Button btnApply;
    internal Button btnClose;

    public ApplyCoupons(ILoyaltyClient client)
    {
      Guard.NotNull(client, nameof(client));
      _client = client;
      InitializeComponent();
    }

    public bool IsManager { get; set; }
    public bool Changed { get; private set; }

    private void btnApply_Click(object sender, EventArgs e)
    {
      // Surrounding spaces are trimmed, and a blank code does nothing, so Enter on an empty box
      // keeps the dialog open.
      var code = txtCouponCode.Text.Trim();
      if (code.Length == 0)
        return;

      try
      {
        // Each request gets its own Uid, while CartUid ties it to the cart of the current sale.
        AsyncHelper.RunSync(() => _client.LoyaltyService.CartResource.AddCouponsAsync(new AddCouponsCommand
        {
          Uid = Guid.NewGuid(),
          CartUid = _client.CurrentCartUid,
          CouponCodes = new List<string> { code }
        }));
        Changed = true;
        DialogResult = DialogResult.OK;
        Close();
      }
      catch (Exception ex)
      {
        MessageBox.Show(this, $"Unable to apply coupon {code}. {ex.Message}", HookProcessing.BaseHook.ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
      }
    }

    private void InitializeComponent()
    {
      this.lblCouponCode = new System.Windows.Forms.Label();
      this.txtCouponCode = new System.Windows.Forms.TextBox();
      this.btnApply = new System.Windows.Forms.Button();
      this.btnClose = new System.Windows.Forms.Button();
      this.SuspendLayout();
      this.lblCouponCode.Location = new System.Drawing.Point(20, 22);
      this.lblCouponCode.Name = "lblCouponCode";
      this.lblCouponCode.Size = new System.Drawing.Size(100, 20);
      this.lblCouponCode.Text = "Coupon Code:";
      this.txtCouponCode.Location = new System.Drawing.Point(125, 20);
      this.txtCouponCode.Name = "txtCouponCode";
      this.txtCouponCode.Size = new System.Drawing.Size(200, 22);
      this.txtCouponCode.TabIndex = 0;
      this.btnApply.Location = new System.Drawing.Point(125, 60);
      this.btnApply.Name = "btnApply";
      this.btnApply.Size = new System.Drawing.Size(95, 32);
      this.btnApply.TabIndex = 1;
      this.btnApply.Text = "&Apply";
      this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
      this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnClose.Location = new System.Drawing.Point(230, 60);
      this.btnClose.Name = "btnClose";
      this.btnClose.Size = new System.Drawing.Size(95, 32);
      this.btnClose.TabIndex = 2;
      this.btnClose.Text = "&Close";
      this.AcceptButton = this.btnApply;
      this.CancelButton = this.btnClose;
      this.ClientSize = new System.Drawing.Size(345, 110);
      this.Controls.Add(this.lblCouponCode);
      this.Controls.Add(this.txtCouponCode);
      this.Controls.Add(this.btnApply);
      this.Controls.Add(this.btnClose);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "ApplyCoupons";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Apply Coupon";
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
