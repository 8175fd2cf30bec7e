/*
 * Collects a card number and an amount, checks them when OK is pressed, and turns them into a
 * TenderTransaction whose type and action depend on Operation and IsReturn. Callers set Operation,
 * CardAmount, CardMax and, for loyalty, LoyaltyCardNumber and LoyaltyTenderCode before showing the
 * form. Configure, which Load also runs, copies these values into the controls. The OK handler
 * rejects bad input without closing the form. The Cancel button closes the form through its
 * DialogResult and leaves Trans unset.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Takes a gift card (or the customer's loyalty balance) and an amount from the cashier for
  /// one tender step: paying with a gift card, activating or reloading a sold card, or paying
  /// with loyalty currency. The amount must be above zero and at most CardMax. On OK, Trans holds
  /// the step that the tender end hook sends to the payment service.
  /// </summary>
  public class GiftForm : Form
  {
    /// <summary>
    /// GiftCard is the default value and also the default branch of both switches, so an unset
    /// Operation acts as a gift card tender.
    /// </summary>
    public enum Operations
    {
      GiftCard,
      Loyalty,
      ActivateCard,
      IncrementCardValue
    }

    private readonly ILoyaltyClient _client;

    internal Label lblCardNumber;
    internal TextBox txtCardNumber;
    internal Label lblAmount;
    internal TextBox txtAmount;
    internal CheckBox chkMoreCards;
    internal Button btnOK;
    internal Button btnCancel;

    public GiftForm(ILoyaltyClient client)
    {
      Guard.NotNull(client, nameof(client));
      _client = client;
      InitializeComponent();
    }

    public POSCashier Cashier { get; set; }
    public bool IsReturn { get; set; }
    /// <summary>
    /// Inclusive upper bound; left at 0 it rejects every amount, because the amount must also be
    /// above zero.
    /// </summary>
    public decimal CardMax { get; set; }
    /// <summary>
    /// Prefills the amount box, and on OK it is replaced by the amount that was accepted.
    /// </summary>
    public decimal CardAmount { get; set; }
    public Operations Operation { get; set; }
    public string LoyaltyCardNumber { get; set; }
    public string LoyaltyTenderCode { get; set; }
    public bool ProcessMoreCards { get; private set; }
    public TenderTransaction Trans { get; private set; }

    /// <summary>
    /// Sets the captions and fields for the operation; runs again on Load, so calling it first is
    /// optional.
    /// </summary>
    public void Configure()
    {
      switch (Operation)
      {
        case Operations.Loyalty:
          Text = "lorlaVel Loyalty Tender";
          // The loyalty card number is fixed; the empty-number check in the OK handler skips
          // loyalty, so an empty value passes.
          txtCardNumber.Text = LoyaltyCardNumber;
          txtCardNumber.ReadOnly = true;
          break;
        case Operations.ActivateCard:
          Text = "lorlaVel Gift Card Activation";
          break;
        case Operations.IncrementCardValue:
          Text = "lorlaVel Gift Card Reload";
          break;
        default:
          Text = "lorlaVel Gift Card Tender";
          break;
      }
      // Only gift card tenders can ask for more cards.
      chkMoreCards.Visible = Operation == Operations.GiftCard;
      // Shown with two decimals in the current culture, so 12.5 appears as "12.50" where the
      // period is the decimal separator.
      txtAmount.Text = CardAmount.ToString("0.00", CultureInfo.CurrentCulture);
    }

    private void GiftForm_Load(object sender, EventArgs e)
    {
      Configure();
    }

    private void btnOK_Click(object sender, EventArgs e)
    {
      // Keeps the form open through each validation failure below; only the final step sets OK.
      DialogResult = DialogResult.None;

      var number = txtCardNumber.Text.Trim();
      if (Operation != Operations.Loyalty && number.Length == 0)
      {
        MessageBox.Show(this, "Enter the card number.", HookProcessing.BaseHook.ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        return;
      }

      // NumberStyles.Currency accepts the culture's currency symbol and group separators, so
      // "$1,234.50" parses as 1234.50 under en-US.
      if (!decimal.TryParse(txtAmount.Text, NumberStyles.Currency, CultureInfo.CurrentCulture, out var amount) || amount <= 0)
      {
        MessageBox.Show(this, "Enter an amount above zero.", HookProcessing.BaseHook.ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        return;
      }

      // Strictly greater is rejected, so with CardMax 50 an amount of 50.00 passes and 50.01 does
      // not.
      if (amount > CardMax)
      {
        MessageBox.Show(this, $"The amount can't be more than {CardMax:C}.", HookProcessing.BaseHook.ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        return;
      }

      CardAmount = amount;
      // A ticked box counts only when it is shown, that is, for gift card tenders.
      ProcessMoreCards = chkMoreCards.Visible && chkMoreCards.Checked;
      Trans = BuildTransaction(number, amount);
      DialogResult = DialogResult.OK;
      Close();
    }

    private TenderTransaction BuildTransaction(string number, decimal amount)
    {
      // Loyalty uses LoyaltyTenderCode and all other operations use the device's gift card tender
      // name. A return reverses the action: a tender switches from Charge to Credit, while an
      // activation or a reload switches to Charge.
      switch (Operation)
      {
        case Operations.Loyalty:
          return new TenderTransaction(TenderTransactionType.LoyaltyCurrency, IsReturn ? TenderActions.Credit : TenderActions.Charge, LoyaltyTenderCode, number, false, amount);
        case Operations.ActivateCard:
          return new TenderTransaction(TenderTransactionType.Gift, IsReturn ? TenderActions.Charge : TenderActions.Activate, _client.DeviceSettings.GiftCardTenderName, number, false, amount);
        case Operations.IncrementCardValue:
          return new TenderTransaction(TenderTransactionType.Gift, IsReturn ? TenderActions.Charge : TenderActions.Credit, _client.DeviceSettings.GiftCardTenderName, number, false, amount);
        default:
          return new TenderTransaction(TenderTransactionType.Gift, IsReturn ? TenderActions.Credit : TenderActions.Charge, _client.DeviceSettings.GiftCardTenderName, number, false, amount);
      }
    }

    private void InitializeComponent()
    {
      this.lblCardNumber = new System.Windows.Forms.Label();
      this.txtCardNumber = new System.Windows.Forms.TextBox();
      this.lblAmount = new System.Windows.Forms.Label();
      this.txtAmount = new System.Windows.Forms.TextBox();
      this.chkMoreCards = new System.Windows.Forms.CheckBox();
      this.btnOK = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.SuspendLayout();
      // 
      // lblCardNumber
      // 
      this.lblCardNumber.Location = new System.Drawing.Point(20, 22);
      this.lblCardNumber.Name = "lblCardNumber";
      this.lblCardNumber.Size = new System.Drawing.Size(100, 20);
      this.lblCardNumber.Text = "Card Number:";
      // 
      // txtCardNumber
      // 
      this.txtCardNumber.Location = new System.Drawing.Point(130, 20);
      this.txtCardNumber.Name = "txtCardNumber";
      this.txtCardNumber.Size = new System.Drawing.Size(200, 22);
      this.txtCardNumber.TabIndex = 0;
      // 
      // lblAmount
      // 
      this.lblAmount.Location = new System.Drawing.Point(20, 56);
      this.lblAmount.Name = "lblAmount";
      this.lblAmount.Size = new System.Drawing.Size(100, 20);
      this.lblAmount.Text = "Amount:";
      // 
      // txtAmount
      // 
      this.txtAmount.Location = new System.Drawing.Point(130, 54);
      this.txtAmount.Name = "txtAmount";
      this.txtAmount.Size = new System.Drawing.Size(120, 22);
      this.txtAmount.TabIndex = 1;
      // 
      // chkMoreCards
      // 
      this.chkMoreCards.Location = new System.Drawing.Point(130, 86);
      this.chkMoreCards.Name = "chkMoreCards";
      this.chkMoreCards.Size = new System.Drawing.Size(200, 22);
      this.chkMoreCards.TabIndex = 2;
      this.chkMoreCards.Text = "Process more cards";
      // 
      // btnOK
      // 
      this.btnOK.Location = new System.Drawing.Point(130, 122);
      this.btnOK.Name = "btnOK";
      this.btnOK.Size = new System.Drawing.Size(95, 32);
      this.btnOK.TabIndex = 3;
      this.btnOK.Text = "&OK";
      this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
      // 
      // btnCancel
      // 
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Location = new System.Drawing.Point(235, 122);
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Size = new System.Drawing.Size(95, 32);
      this.btnCancel.TabIndex = 4;
      this.btnCancel.Text = "&Cancel";
      // 
      // GiftForm
      // 
      this.AcceptButton = this.btnOK;
      this.CancelButton = this.btnCancel;
      this.ClientSize = new System.Drawing.Size(350, 170);
      this.Controls.Add(this.lblCardNumber);
      this.Controls.Add(this.txtCardNumber);
      this.Controls.Add(this.lblAmount);
      this.Controls.Add(this.txtAmount);
      this.Controls.Add(this.chkMoreCards);
      this.Controls.Add(this.btnOK);
      this.Controls.Add(this.btnCancel);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "GiftForm";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Load += new System.EventHandler(this.GiftForm_Load);
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
