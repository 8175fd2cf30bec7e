/*
 * Runs a list of gift card and loyalty currency tender transactions through the loyalty client's
 * payment service one at a time, showing each as a grid row whose Status and Balance cells update
 * as results arrive. On load the grid is filled from TransList, then ProcessTenderListAsync walks
 * the list in order and sends each item, by type and action, to a submit method. A submit method
 * returns false to ask for the same item again (the user chose Retry) and true to move on. Any
 * item marked failed sets a shared flag: with no failures the dialog closes itself, otherwise
 * Close is enabled so the operator can read the results.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using lorlaVel.Utilities;
using LorlaVel.VSFramework.Payments;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
  public partial class TenderTransactionProcessing : Form
  {
    /// <summary>
    /// Guarded non-null in the constructor; every service call goes through its PaymentService.
    /// </summary>
    private readonly ILoyaltyClient _client = null;

    /// <summary>
    /// Set only by MarkTransactionFailed and never reset; after the whole list is processed it
    /// decides between closing the dialog and enabling the Close button.
    /// </summary>
    private bool _failure = false;

    public int CustomerId { get; set; }

    public Guid CustomerUid { get; set; }

    /// <summary>
    /// Must be assigned before the form loads. Grid rows are added in list order and the submit
    /// methods address both the list and the grid by the same index, so the two must stay aligned.
    /// </summary>
    public IList<TenderTransaction> TransList { get; set; }

    /// <summary>
    /// Created once per dialog instance and passed only to redeem requests, so every redeem from
    /// this dialog, retries included, carries the same value.
    /// </summary>
    private Guid _commandUid { get; set; }

    public TenderTransactionProcessing(ILoyaltyClient client)
    {
      Guard.NotNull(client, "client");

      _client = client;

      _commandUid = Guid.NewGuid();

      InitializeComponent();
    }

    /// <summary>
    /// As an event handler this is async void; ConfigureAwait(true) throughout keeps continuations
    /// on the UI thread, where the grid and message boxes are touched.
    /// </summary>
    private async void TenderTransactionProcessing_Load(object sender, EventArgs e)
    {
      // set our table
      foreach (var trans in TransList)
      {
        var row = new DataGridViewRow();

        // CreateCells gives the row one cell per grid column, so indexes 0 to 5 map to Type,
        // Number, Action, Amount, Status and Balance.
        row.CreateCells(this.dgvTransList);

        row.Cells[0].Value = trans.Type;
        row.Cells[1].Value = trans.Number;
        row.Cells[2].Value = trans.Action;
        row.Cells[3].Value = trans.Amount;
        // Currency format of the current culture, so an amount of 25 shows as $25.00 under en-US.
        row.Cells[3].Style.Format = "C";
        row.Cells[3].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
        // Status and Balance start blank and are filled in by MarkTransactionSuccess or
        // MarkTransactionFailed.
        row.Cells[4].Value = string.Empty;
        row.Cells[5].Value = string.Empty;

        dgvTransList.Rows.Add(row);
      }

      // Processing starts only after all rows exist, because the submit methods write into rows by
      // index.
      await ProcessTenderListAsync().ConfigureAwait(true);
    }

    private async Task ProcessTenderListAsync()
    {
      // Items run strictly in order; each must succeed, fail or be cancelled before the next is
      // sent.
      for (int index = 0; index < TransList.Count; index++)
      {
        bool done = false;
        // There is no retry limit: the same item is resubmitted for as long as the user keeps
        // choosing Retry.
        while (!done)
        {
          done = await SubmitLoyaltyTransactionAsync(index).ConfigureAwait(true);
        }
      }

      if (!_failure)
      {
        // The Close button also returns Cancel, so the dialog result is the same whether or not
        // any item failed.
        this.DialogResult = DialogResult.Cancel;
        this.Close();
      }
      else
      {
        // Close starts disabled and the form has no control box, so this is the only way the
        // operator can dismiss the dialog after a failure.
        btnClose.Enabled = true;
      }
    }

    private async Task<bool> SubmitLoyaltyTransactionAsync(int index)
    {
      //show processing
      this.dgvTransList.Rows[index].Cells[4].Value = "Processing...";

      var trans = TransList[index];

      // A type other than Gift or LoyaltyCurrency returns true without a status change, leaving
      // the row at "Processing..." and the failure flag untouched.
      switch (trans.Type)
      {
        case TenderTransactionType.Gift:
          return await SubmitGiftTransactionAsync(index, trans).ConfigureAwait(true);

        case TenderTransactionType.LoyaltyCurrency:
          return await SubmitLoyaltyCurrencyTransactionAsync(index, trans).ConfigureAwait(true);

      }

      return true;
    }

    private async Task<bool> SubmitGiftTransactionAsync(int index, TenderTransaction trans)
    {
      switch (trans.Action)
      {
        case TenderActions.Activate:
          return await SubmitGiftActivateAsync(index, trans).ConfigureAwait(true);

        case TenderActions.Credit:
          return await SubmitGiftCreditAsync(index, trans).ConfigureAwait(true);

        case TenderActions.Charge:
          return await SubmitGiftChargeAsync(index, trans).ConfigureAwait(true);

        // Any unsupported action lands here; the row is marked failed and true is returned so the
        // item is not retried.
        default:
          MessageBox.Show(this,
                          $"Unable to activate gift card {trans.Number} for {trans.Amount:C}.  Information: {$"Unsupported action - {trans.Action}"}",
                          "lorlaVel POS Connector",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Warning);
          MarkTransactionFailed(index);
          return true;
      }
    }

    private async Task<bool> SubmitGiftActivateAsync(int index, TenderTransaction transaction)
    {
      try
      {
        CardResponse response = await this.ActivateGiftCardAsync(transaction).ConfigureAwait(true);

        // A non-success activation offers a credit of the same amount to the same card as a
        // fallback, instead of offering Retry.
        if (response.Status != CardRequestStatus.Success)
        {
          var doCredit = MessageBox.Show(this,
                                         $"Information: {response.Message} If you would like to credit the card, click YES to proceed.",
                                         "lorlaVel POS Connector",
                                         MessageBoxButtons.YesNo,
                                         MessageBoxIcon.Question);

          if (doCredit == DialogResult.Yes)
          {
            // If the user picks Retry inside the fallback credit, the credit is repeated until it
            // succeeds or the user cancels; the row is left with whatever status the credit set.
            bool creditDone = false;
            // Each pass runs the credit once; a false result (Retry chosen in the credit's own
            // prompt) repeats it here.
            while (!creditDone)
            {
              creditDone = await this.SubmitGiftCreditAsync(index, transaction).ConfigureAwait(true);
            }
          }
          else
          {
            MarkTransactionFailed(index);
          }

          return true;
        }
        else
        {
          MarkTransactionSuccess(index, response.CurrentBalance);
        }

        return true;
      }
      catch (OperationCanceledException)
      {
        // Cancellation moves on without touching the row or the failure flag, so the row keeps
        // "Processing...". Every request in this class passes CancellationToken.None.
        return true;
      }
      catch (Exception ex)
      {
        // Choosing Retry returns false, so the caller reruns the whole item: the status resets to
        // "Processing..." and the activation is requested again.
        if (MessageBox.Show(this,
                        $"Unable to activate gift card {transaction.Number} for {transaction.Amount:C}.  Error: {ex.Message}",
                        "lorlaVel POS Connector",
                        MessageBoxButtons.RetryCancel,
                        MessageBoxIcon.Question) == DialogResult.Cancel)
        {
          MarkTransactionFailed(index);
          return true;
        }
        else
        {
          return false;
        }
      }
    }

    private async Task<CardResponse> ActivateGiftCardAsync(TenderTransaction trans)
    {
      // Activation is the only gift call that sends CustomerUid; credit and charge send only the
      // card number and amount.
      return await this._client.PaymentService.GiftCardActivateAsync(this.CustomerUid, trans.Number, trans.Amount, CancellationToken.None).ConfigureAwait(true);
    }

    private async Task<CardResponse> CreditGiftCardAsync(TenderTransaction trans)
    {
      return await this._client.PaymentService.GiftCardCreditAsync(trans.Number, trans.Amount, CancellationToken.None).ConfigureAwait(true);
    }

    /// <summary>
    /// Follows the same result rules as the other submit methods, and also serves as the activation
    /// fallback.
    /// </summary>
    private async Task<bool> SubmitGiftCreditAsync(int index, TenderTransaction transaction)
    {
      try
      {
        CardResponse response = await CreditGiftCardAsync(transaction).ConfigureAwait(true);

        // A non-success response gets the same Retry or Cancel choice as an exception, but the
        // message shows the service's text instead of the exception text.
        if (response.Status != CardRequestStatus.Success)
        {
          if (MessageBox.Show(this,
                          $"Unable to credit gift card {transaction.Number} for {transaction.Amount:C}.  Information: {response.Message}",
                          "lorlaVel POS Connector",
                          MessageBoxButtons.RetryCancel,
                          MessageBoxIcon.Question) == DialogResult.Cancel)
          {
            MarkTransactionFailed(index);
            return true;
          }
          else
          {
            return false;
          }
        }
        else
        {
          MarkTransactionSuccess(index, response.CurrentBalance);
        }

        return true;
      }
      catch (OperationCanceledException)
      {
        return true;
      }
      catch (Exception ex)
      {
        if (MessageBox.Show(this,
                        $"Unable to credit gift card {transaction.Number} for {transaction.Amount:C}.  Error: {ex.Message}",
                        "lorlaVel POS Connector",
                        MessageBoxButtons.RetryCancel,
                        MessageBoxIcon.Question) == DialogResult.Cancel)
        {
          MarkTransactionFailed(index);
          return true;
        }
        else
        {
          return false;
        }
      }
    }

    /// <summary>
    /// Same pattern as the credit: success records the balance, and Cancel marks the row failed.
    /// Retry returns false so the charge is sent again.
    /// </summary>
    private async Task<bool> SubmitGiftChargeAsync(int index, TenderTransaction transaction)
    {
      try
      {
        CardResponse response = await ChargeGiftCard(transaction).ConfigureAwait(true);

        if (response.Status != CardRequestStatus.Success)
        {
          if (MessageBox.Show(this,
                          $"Unable to charge gift card {transaction.Number} for {transaction.Amount:C}.  Information: {response.Message}",
                          "lorlaVel POS Connector",
                          MessageBoxButtons.RetryCancel,
                          MessageBoxIcon.Question) == DialogResult.Cancel)
          {
            MarkTransactionFailed(index);
            return true;
          }
          else
          {
            return false;
          }
        }
        else
        {
          MarkTransactionSuccess(index, response.CurrentBalance);
        }

        return true;
      }
      catch (OperationCanceledException)
      {
        return true;
      }
      catch (Exception ex)
      {
        if (MessageBox.Show(this,
                        $"Unable to charge gift card {transaction.Number} for {transaction.Amount:C}.  Error: {ex.Message}",
                        "lorlaVel POS Connector",
                        MessageBoxButtons.RetryCancel,
                        MessageBoxIcon.Question) == DialogResult.Cancel)
        {
          MarkTransactionFailed(index);
          return true;
        }
        else
        {
          return false;
        }
      }
    }

    private async Task<CardResponse> ChargeGiftCard(TenderTransaction trans)
    {
      return await _client.PaymentService.GiftCardChargeAsync(trans.Number, trans.Amount, CancellationToken.None).ConfigureAwait(true);
    }

    /// <summary>
    /// Sets Status to "Success" and shows the returned balance in Balance with currency format, for
    /// example 12.5 shows as $12.50 under en-US.
    /// </summary>
    private void MarkTransactionSuccess(int index, decimal balance)
    {
      this.dgvTransList.Rows[index].Cells[4].Value = "Success";
      this.dgvTransList.Rows[index].Cells[5].Style.Format = "C";
      this.dgvTransList.Rows[index].Cells[5].Value = balance;
    }

    /// <summary>
    /// Besides marking the row, this is the only place the failure flag is set, so it controls
    /// whether the dialog auto-closes. The red cell is not cleared later because processing moves
    /// to the next index.
    /// </summary>
    private void MarkTransactionFailed(int index)
    {
      _failure = true;

      this.dgvTransList.Rows[index].Cells[4].Value = "Failed";
      this.dgvTransList.Rows[index].Cells[4].Style.BackColor = Color.Red;
      this.dgvTransList.Rows[index].Cells[4].Style.ForeColor = Color.White;
    }

    /// <summary>
    /// For loyalty currency, Credit maps to a credit by customer, Charge to a redeem, and Activate
    /// is rejected as unsupported.
    /// </summary>
    private async Task<bool> SubmitLoyaltyCurrencyTransactionAsync(int index, TenderTransaction trans)
    {
      switch (trans.Action)
      {
        case TenderActions.Credit:
          return await SubmitLoyaltyCreditAsync(index, trans).ConfigureAwait(true);

        case TenderActions.Charge:
          return await SubmitLoyaltyRedeemAsync(index, trans).ConfigureAwait(true);

        default:
          MessageBox.Show(this,
                        $"Unable to submit loyalty action {trans.Action} for {trans.Amount:C}.  Information: {"Unsupported action"}",
                        "lorlaVel POS Connector",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning);
          MarkTransactionFailed(index);
          return true;
      }
    }

    private async Task<CardResponse> LoyaltyCreditAsync(TenderTransaction transaction)
    {
      // Loyalty credits are keyed by CustomerUid, not by the transaction's card number.
      return await _client.PaymentService.CreditByUidAsync(this.CustomerUid, transaction.Amount, CancellationToken.None).ConfigureAwait(true);
    }

    private async Task<bool> SubmitLoyaltyCreditAsync(int index, TenderTransaction transaction)
    {
      try
      {
        CardResponse response = await LoyaltyCreditAsync(transaction).ConfigureAwait(true);

        if (response.Status != CardRequestStatus.Success)
        {
          if (MessageBox.Show(this,
                          $"Unable to credit loyalty customer {this.CustomerUid} for {transaction.Amount:C}.  Information: {response.Message}",
                          "lorlaVel POS Connector",
                          MessageBoxButtons.RetryCancel,
                          MessageBoxIcon.Question) == DialogResult.Cancel)
          {
            MarkTransactionFailed(index);
            return true;
          }
          else
          {
            return false;
          }
        }
        else
        {
          MarkTransactionSuccess(index, response.CurrentBalance);
        }

        return true;
      }
      catch (OperationCanceledException)
      {
        return true;
      }
      catch (Exception ex)
      {
        if (MessageBox.Show(this,
                        $"Unable to credit loyalty customer {this.CustomerUid} for {transaction.Amount:C}.  Error: {ex.Message}",
                        "lorlaVel POS Connector",
                        MessageBoxButtons.RetryCancel,
                        MessageBoxIcon.Question) == DialogResult.Cancel)
        {
          MarkTransactionFailed(index);
          return true;
        }
        else
        {
          return false;
        }
      }
    }

    /// <summary>
    /// Same result rules as the other submit methods, applied to a redeem of loyalty currency.
    /// </summary>
    private async Task<bool> SubmitLoyaltyRedeemAsync(int index, TenderTransaction transaction)
    {
      try
      {
        CardResponse response = await LoyaltyRedeemAsync(transaction).ConfigureAwait(true);

        if (response.Status != CardRequestStatus.Success)
        {
          if (MessageBox.Show(this,
                          $"Unable to capture loyalty customer {this.CustomerUid} for {transaction.Amount:C}.  Information: {response.Message}",
                          "lorlaVel POS Connector",
                          MessageBoxButtons.RetryCancel,
                          MessageBoxIcon.Question) == DialogResult.Cancel)
          {
            MarkTransactionFailed(index);
            return true;
          }
          else
          {
            return false;
          }
        }
        else
        {
          MarkTransactionSuccess(index, response.CurrentBalance);
        }

        return true;
      }
      catch (OperationCanceledException)
      {
        return true;
      }
      catch (Exception ex)
      {
        if (MessageBox.Show(this,
                        $"Unable to capture loyalty customer {this.CustomerUid} for {transaction.Amount:C}.  Error: {ex.Message}",
                        "lorlaVel POS Connector",
                        MessageBoxButtons.RetryCancel,
                        MessageBoxIcon.Question) == DialogResult.Cancel)
        {
          MarkTransactionFailed(index);
          return true;
        }
        else
        {
          return false;
        }
      }
    }

    private async Task<CardResponse> LoyaltyRedeemAsync(TenderTransaction transaction)
    {
      // The only request that sends _commandUid and the transaction's TenderCode along with the
      // customer and amount.
      return await this._client.PaymentService.RedeemByUidAsync(this.CustomerUid, _commandUid, transaction.Amount, transaction.TenderCode, CancellationToken.None).ConfigureAwait(true);
    }
  }
}
