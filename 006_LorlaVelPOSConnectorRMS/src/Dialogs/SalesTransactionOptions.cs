/*
 * Edits the connector's details for the current sale: Load copies POSTransInfo.Current into the
 * controls, and OK writes them back. The Cancel button closes the form through its DialogResult
 * and leaves POSTransInfo.Current unchanged. Only the comment is also copied to the RMS
 * transaction.
 */
using System;
using System.Windows.Forms;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Options of the sale in progress: gift flag and gift message, comment and instructions. OK
  /// keeps them with the connector's transaction details and puts the comment on the RMS
  /// transaction.
  /// </summary>
  public class SalesTransactionOptions : Form
  {
    private readonly ILoyaltyClient _client;

    internal CheckBox chkIsGift;
    internal Label lblGiftComment;
    internal TextBox txtGiftComment;
    internal Label lblComment;
    internal TextBox txtComment;
    internal Label lblInstructions;
    internal TextBox txtInstructions;
    internal Button btnOK;
    internal Button btnCancel;

    public SalesTransactionOptions(ILoyaltyClient client)
    {
      Guard.NotNull(client, nameof(client));
      _client = client;
      InitializeComponent();
    }

    public POSSession Session { get; set; }

    private void SalesTransactionOptions_Load(object sender, EventArgs e)
    {
      // Read here and again in the OK handler, so the dialog works on the shared current
      // transaction info rather than on a copy it owns.
      var info = POSTransInfo.Current;
      chkIsGift.Checked = info.IsGift;
      txtGiftComment.Text = info.GiftComment;
      txtComment.Text = info.Comment;
      txtInstructions.Text = info.Instructions;
    }

    private void btnOK_Click(object sender, EventArgs e)
    {
      var info = POSTransInfo.Current;
      info.IsGift = chkIsGift.Checked;
      // The gift message is saved even when the gift box is unticked.
      info.GiftComment = txtGiftComment.Text;
      info.Comment = txtComment.Text;
      info.Instructions = txtInstructions.Text;
      // Session is optional; without it the comment is kept only in the connector's transaction
      // info.
      if (Session != null)
        Session.Transaction.Comment = txtComment.Text;
      DialogResult = DialogResult.OK;
      Close();
    }

    private void InitializeComponent()
    {
      this.chkIsGift = new System.Windows.Forms.CheckBox();
      this.lblGiftComment = new System.Windows.Forms.Label();
      this.txtGiftComment = new System.Windows.Forms.TextBox();
      this.lblComment = new System.Windows.Forms.Label();
      this.txtComment = new System.Windows.Forms.TextBox();
      this.lblInstructions = new System.Windows.Forms.Label();
      this.txtInstructions = new System.Windows.Forms.TextBox();
      this.btnOK = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.SuspendLayout();
      this.chkIsGift.Location = new System.Drawing.Point(20, 16);
      this.chkIsGift.Name = "chkIsGift";
      this.chkIsGift.Size = new System.Drawing.Size(200, 22);
      this.chkIsGift.TabIndex = 0;
      this.chkIsGift.Text = "This sale is a gift";
      this.lblGiftComment.Location = new System.Drawing.Point(20, 46);
      this.lblGiftComment.Name = "lblGiftComment";
      this.lblGiftComment.Size = new System.Drawing.Size(110, 20);
      this.lblGiftComment.Text = "Gift Message:";
      this.txtGiftComment.Location = new System.Drawing.Point(135, 44);
      this.txtGiftComment.Name = "txtGiftComment";
      this.txtGiftComment.Size = new System.Drawing.Size(260, 22);
      this.txtGiftComment.TabIndex = 1;
      this.lblComment.Location = new System.Drawing.Point(20, 78);
      this.lblComment.Name = "lblComment";
      this.lblComment.Size = new System.Drawing.Size(110, 20);
      this.lblComment.Text = "Comment:";
      this.txtComment.Location = new System.Drawing.Point(135, 76);
      this.txtComment.Name = "txtComment";
      this.txtComment.Size = new System.Drawing.Size(260, 22);
      this.txtComment.TabIndex = 2;
      this.lblInstructions.Location = new System.Drawing.Point(20, 110);
      this.lblInstructions.Name = "lblInstructions";
      this.lblInstructions.Size = new System.Drawing.Size(110, 20);
      this.lblInstructions.Text = "Instructions:";
      this.txtInstructions.Location = new System.Drawing.Point(135, 108);
      this.txtInstructions.Name = "txtInstructions";
      this.txtInstructions.Size = new System.Drawing.Size(260, 22);
      this.txtInstructions.TabIndex = 3;
      this.btnOK.Location = new System.Drawing.Point(195, 148);
      this.btnOK.Name = "btnOK";
      this.btnOK.Size = new System.Drawing.Size(95, 32);
      this.btnOK.TabIndex = 4;
      this.btnOK.Text = "&OK";
      this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Location = new System.Drawing.Point(300, 148);
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Size = new System.Drawing.Size(95, 32);
      this.btnCancel.TabIndex = 5;
      this.btnCancel.Text = "&Cancel";
      this.AcceptButton = this.btnOK;
      this.CancelButton = this.btnCancel;
      this.ClientSize = new System.Drawing.Size(415, 195);
      this.Controls.Add(this.chkIsGift);
      this.Controls.Add(this.lblGiftComment);
      this.Controls.Add(this.txtGiftComment);
      this.Controls.Add(this.lblComment);
      this.Controls.Add(this.txtComment);
      this.Controls.Add(this.lblInstructions);
      this.Controls.Add(this.txtInstructions);
      this.Controls.Add(this.btnOK);
      this.Controls.Add(this.btnCancel);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "SalesTransactionOptions";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Transaction Options";
      this.Load += new System.EventHandler(this.SalesTransactionOptions_Load);
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
