/*
 * Lets a user look up a transaction recorded at another store through the loyalty client, pick how
 * much of each line to return, and turn the choice into negative entries on the current POS
 * session. The store code is resolved to a store id, then the store id and transaction number
 * fetch a TransactionReturn, which fills the tender box and the grid. Edits to the return quantity
 * are range-checked and the row's tax and extended amount recomputed. Create Return writes
 * entries, sets ExternalKey on each source line and stores the return in POSTransInfo.Current,
 * which ValidateReturn later reads to check the session's entries against the original lines.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

using lorlaVel.Connectors.LoyaltyEngine;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.Core.Extensions;
using LorlaVel.POSConnector.RMS.Dialogs;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using lorlaVel.Utilities;
using LorlaVel.VSFramework.OrderProcessing;
using Customer = lorlaVel.Connectors.LoyaltyEngine.Customer;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Dialog for supporting returns within lorlaVel(input returns from another store).
  /// </summary>
  public partial class MultiStoreReturn : Form
  {
    /// <summary>
    /// Holds LoadDataGridImpl so the same method can be handed to Control.Invoke when the grid is
    /// filled from a non-UI thread.
    /// </summary>
    private readonly LoadDataGridDelegate LoadDataGrid;
    private readonly ILoyaltyClient _client;
    private readonly POSSession _session;

    /// <summary>
    /// The transaction last loaded into the grid; row Tags point at its lines, and it is passed on
    /// through POSTransInfo.Current when the return is created.
    /// </summary>
    private TransactionReturn _transReturn;

    /// <summary>
    /// Non-null only while a store lookup is running; the Esc key handler reads it to cancel that
    /// request.
    /// </summary>
    private CancellationTokenSource _cancelSource;
    private delegate void LoadDataGridDelegate(TransactionReturn transReturn);

    public MultiStoreReturn(ILoyaltyClient client, POSSession session)
    {
      // Check parameters
      Guard.NotNull(client, "client");

      _client = client;
      _session = session;

      InitializeComponent();

      LoadDataGrid = LoadDataGridImpl;
    }

    #region Text Enter/Leave/Change event handlers

    /// <summary>
    /// Enter runs Get Transaction once a store code is typed, otherwise Select Store; Get
    /// Transaction is enabled only when both boxes hold non-blank text, so a store "12" with a
    /// transaction of spaces leaves it disabled.
    /// </summary>
    private void Text_TextChanged(object sender, EventArgs e)
    {
      if (storeCodeText.Text.Trim().Length == 0)
      {
        AcceptButton = selectStoreButton;
      }
      else
      {
        AcceptButton = getTransactionButton;
      }

      getTransactionButton.Enabled = (storeCodeText.Text.Trim().Length > 0 && transactionText.Text.Trim().Length > 0);
    }

    /// <summary>
    /// Stops at the first failed step and puts focus back in the box to correct; the helpers have
    /// already shown any warning.
    /// </summary>
    private async void GetTransactionButton_Click(object sender, EventArgs e)
    {
      int storeId = await GetStoreIdAsync(storeCodeText.Text);
      if (storeId == 0)
      {
        storeCodeText.Select();
        return;
      }

      TransactionReturn transReturn = await GetTransactionReturn(storeId, transactionText.Text);
      if (transReturn == null)
      {
        transactionText.Select();
        return;
      }

      LoadTenderBox(transReturn);
      LoadDataGrid.Invoke(transReturn);
    }

    /// <summary>
    /// Returns 0 for not found, cancelled and failed alike; not found and failed show a warning,
    /// while a cancel by Esc returns quietly.
    /// </summary>
    private async Task<int> GetStoreIdAsync(string storeCode)
    {
      try
      {
        int storeId = await GetStoreIdFromServerAsync(storeCode, "Requesting store information from lorlaVel...Press <esc> to cancel");
        if (storeId == 0)
        {
          MessageBox.Show(this, string.Format("Store '{0}' was not found in lorlaVel.", storeCodeText.Text), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        return storeId;
      }
      catch (OperationCanceledException)
      {
        return 0;
      }
      catch (Exception ex)
      {
        MessageBox.Show(this, string.Format("An error occurred requesting store information for {0} from lorlaVel. {1}", storeCodeText.Text, ex.Message), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        return 0;
      }
    }

    private async Task<int> GetStoreIdFromServerAsync(string storeCode, string statusMsg)
    {
      try
      {
        ShowProgress(statusMsg);
        // A new source is made per request and its token is passed to the store lookup; the
        // finally block clears the field so a later Esc is no longer treated as a cancel.
        _cancelSource = new CancellationTokenSource();
        return await _client.LegacyService.StoreIdFromBusinessKeyAsync(storeCode, _cancelSource.Token);
      }
      finally
      {
        _cancelSource = null;
        HideProgress();
      }
    }

    private async Task<TransactionReturn> GetTransactionReturn(int storeId, string externalId)
    {
      try
      {
        TransactionReturn transReturn = await GetReturnFromServerAsync(storeId, externalId, "Requesting transaction from lorlaVel...Press <esc> to cancel");
        if (transReturn == null)
        {
          MessageBox.Show(this, "Transaction was not found in lorlaVel.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        return transReturn;
      }
      catch (OperationCanceledException)
      {
        return null;
      }
      catch (Exception ex)
      {
        MessageBox.Show(this, $"An error occurred requesting transaction {storeCodeText.Text + "." + transactionText.Text} from lorlaVel. {ex.Message}", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        return null;
      }
    }


    private async Task<TransactionReturn> GetReturnFromServerAsync(int storeId, string externalId, string statusMsg)
    {
      try
      {
        ShowProgress(statusMsg);
        // This request uses CancellationToken.None and leaves _cancelSource unset, so the Esc
        // cancel path covers only the store lookup.
        return await _client.LegacyService.GetTransactionReturnFromExternalKeyAsync(storeId, externalId, CancellationToken.None);
      }
      finally
      {
        HideProgress();
      }
    }

    private void ShowProgress(string statusMsg)
    {
      SetAsyncOperationState(true);
      statusLabel.Text = statusMsg;
    }

    private void HideProgress()
    {
      SetAsyncOperationState(false);
      statusLabel.Text = "";
    }

    /// <summary>
    /// Shared by ShowProgress and HideProgress; the Create Return button is disabled in both cases
    /// and only LoadDataGridImpl turns it back on, so a lookup that ends in an error leaves it off
    /// even with earlier rows still in the grid.
    /// </summary>
    private void SetAsyncOperationState(bool starting)
    {
      progressBar.Visible = starting;
      progressBar.Enabled = starting;

      statusLabel.Visible = starting;

      createReturnButton.Enabled = false;
      getTransactionButton.Enabled = (!starting && (storeCodeText.Text.Trim().Length > 0 && transactionText.Text.Trim().Length > 0));
      selectStoreButton.Enabled = !starting;
      cancelButton.Enabled = !starting;
    }


    #endregion

    /// <summary>
    /// Example: payments of 10 and 5 with tenders titled Cash and Check give "Cash: $10.00, Check:
    /// $5.00" under a dollar culture; amounts use the current culture's currency format.
    /// </summary>
    private void LoadTenderBox(TransactionReturn transReturn)
    {
      StringBuilder sb = new StringBuilder();

      foreach (TransactionPayment payment in transReturn.TransactionPayments)
      {
        sb.AppendFormat("{0}: {1:C}, ", GetPaymentTender(payment), payment.Amount);
      }

      // Drops the trailing ", " after the last payment; with no payments the builder stays empty
      // and the box is cleared.
      if (sb.Length >= 2)
      {
        sb.Length -= 2;
      }

      tenderText.Text = sb.ToString();
    }

    /// <summary>
    /// Falls back from the tender's title, to its code, to the payment's own tender code, and
    /// finally to a text with the tender id.
    /// </summary>
    private string GetPaymentTender(TransactionPayment payment)
    {
      // Check if there is a tender object with valid title
      if (payment.Tender != null)
      {
        if (!string.IsNullOrEmpty(payment.Tender.Title))
        {
          return payment.Tender.Title;
        }

        if (!string.IsNullOrEmpty(payment.Tender.Code))
        {
          return payment.Tender.Code;
        }
      }

      if (!string.IsNullOrEmpty(payment.TenderCode))
      {
        return payment.TenderCode;
      }

      return string.Format("Unknown tender {0}", payment.TenderId);
    }

    private void LoadDataGridImpl(TransactionReturn transReturn)
    {
      // Stored before the disposed check, so the field reflects the latest load even when the grid
      // can no longer show it.
      _transReturn = transReturn;
      if (gridEntries.IsDisposed)
        return;

      // Re-enters through the delegate on the grid's thread; the recursive call then finds
      // InvokeRequired false and does the work.
      if (gridEntries.InvokeRequired)
      {
        gridEntries.Invoke(LoadDataGrid, transReturn);
        return;
      }

      gridEntries.Rows.Clear();

      bool anyPositiveQty = false;

      foreach (TransactionLine transLine in transReturn.TransactionLines)
      {
        int rowIndex = gridEntries.Rows.Add();
        var row = gridEntries.Rows[rowIndex];
        try
        {
          // Set by any nonzero quantity, negative included, and it alone decides whether Create
          // Return is enabled.
          if (transLine.Quantity != 0)
            anyPositiveQty = true;

          row.Cells["lookupCodeCol"].Value = transLine.LookupCode;
          row.Cells["descriptionCol"].Value = transLine.Description;
          row.Cells["quantityCol"].Value = transLine.Quantity;
          row.Cells["quantityCol"].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
          row.Cells["quantityCol"].Style.Format = "G";
          // The return quantity starts at the full original quantity and is the only editable
          // column.
          row.Cells["returnQuantityCol"].Value = transLine.Quantity;
          row.Cells["returnQuantityCol"].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
          row.Cells["returnQuantityCol"].Style.Format = "G";
          row.Cells["priceCol"].Value = transLine.Price;
          row.Cells["priceCol"].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
          row.Cells["priceCol"].Style.Format = "C";
          // Shows the line discount plus the line's share of the transaction discount as one
          // amount.
          row.Cells["discountCol"].Value = transLine.Discount + transLine.TransactionDiscount;
          row.Cells["discountCol"].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
          row.Cells["discountCol"].Style.Format = "C";
          row.Cells["taxCol"].Value = transLine.Tax;
          row.Cells["taxCol"].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
          row.Cells["taxCol"].Style.Format = "C";
          // Example: quantity 4, price 10, discount 1, TransactionDiscount 2, tax 3 gives 4 × 9 −
          // 2 + 3 = 37; here Tax is taken as given, while CellValidated recomputes tax from
          // TaxDetails.
          row.Cells["extendedCol"].Value = transLine.Quantity * (transLine.Price - transLine.Discount) - transLine.TransactionDiscount + transLine.Tax;
          row.Cells["extendedCol"].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
          row.Cells["extendedCol"].Style.Format = "C";

          // Links the row to its source line; CellValidated and CreateReturn cast the Tag back.
          row.Tag = transLine;
        }
        catch (Exception ex)
        {
          // A failure in one row is only written to the console; the row stays in the grid,
          // possibly partly filled and without a Tag.
          Console.Write(ex.Message);
        }
      }

      createReturnButton.Enabled = anyPositiveQty;

      if (gridEntries.Rows.Count > 0)
      {
        // Preselects the return quantity cell of the first row so typing edits it at once.
        gridEntries.Rows[0].Cells["returnQuantityCol"].Selected = true;
        gridEntries.Select();
      }
    }

    private void MultiStoreReturn_KeyPress(object sender, KeyPressEventArgs e)
    {
      // Character 27 is Esc: during a store lookup it cancels the request, otherwise it clicks
      // Cancel, whose DialogResult closes the form as cancelled.
      if (e.KeyChar == 27)  // escape
      {
        var source = _cancelSource;
        if (source != null)
        {
          source.Cancel();
          e.Handled = true;
        }
        else
        {
          cancelButton.PerformClick();
          e.Handled = true;
        }
      }
    }


    private void Text_Enter(object sender, EventArgs e)
    {
      // Tests the raw text without trimming, unlike Text_TextChanged, so a store code of only
      // spaces still makes Get Transaction the accept button.
      if (string.IsNullOrEmpty(storeCodeText.Text))
      {
        AcceptButton = selectStoreButton;
      }
      else
      {
        AcceptButton = getTransactionButton;
      }

      ((TextBox)sender).SelectAll();
    }

    /// <summary>
    /// Once focus leaves either text box, Enter triggers Create Return.
    /// </summary>
    private void Text_Leave(object sender, EventArgs e)
    {
      AcceptButton = createReturnButton;
    }

    private void GridEntries_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
    {
      // Index 3 is returnQuantityCol by the order the columns were added; ColumnIndex does not
      // change when the user reorders columns.
      if (e.ColumnIndex != 3)  //qty
      {
        return; //continue normal processing
      }

      // The cast needs quantityCol to hold a boxed decimal, as LoadDataGridImpl stores from
      // transLine.Quantity.
      decimal origQuantity = (decimal)gridEntries.Rows[e.RowIndex].Cells["quantityCol"].Value;

      decimal returnQuantity;

      // Accepts 0 through the original quantity inclusive; with an original of 4, "5", "-1" and
      // "abc" are refused and e.Cancel keeps the cell in edit.
      if ((false == decimal.TryParse(e.FormattedValue.ToString(), out returnQuantity)) ||
          (returnQuantity < 0) || returnQuantity > origQuantity)
      {
        MessageBox.Show(this, string.Format("The return quantity must be between 0 and {0}.", origQuantity), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        e.Cancel = true;
      }
    }

    private void MultiStoreReturn_Load(object sender, EventArgs e)
    {

    }

    /// <summary>
    /// Runs after any cell in the row validates. Example: quantity 4, price 10, discount 1,
    /// TransactionDiscount 2, return 3 gives a share of 0.5 per unit and netPrice 27 − 1.50 =
    /// 25.50; one 8% detail gives tax 2.04 and extended 27.54.
    /// </summary>
    private void GridEntries_CellValidated(object sender, DataGridViewCellEventArgs e)
    {
      DataGridViewRow row = gridEntries.Rows[e.RowIndex];

      TransactionLine transLine = (TransactionLine)row.Tag;

      // Convert.ToDecimal accepts the text typed into the cell; writing it back below stores a
      // decimal, which the casts in CreateReturn need.
      decimal returnQuantity = Convert.ToDecimal(row.Cells["returnQuantityCol"].Value);
      // A zero quantity divides by 1 instead, so the whole transaction discount counts as the
      // per-unit share.
      decimal discountPerQty = transLine.TransactionDiscount / (transLine.Quantity != 0 ? transLine.Quantity : 1);

      decimal netPrice = (returnQuantity * (transLine.Price - transLine.Discount)) -
          Math.Round(returnQuantity * discountPerQty, 2, MidpointRounding.AwayFromZero);

      decimal tax = 0m;
      foreach (TaxDetail detail in transLine.TaxDetails)
      {
        // Each rate is a percentage of the same net amount; rounding happens once on the sum, not
        // per detail.
        tax += (netPrice * (detail.TaxRate / 100));
      }
      tax = Math.Round(tax, 2, MidpointRounding.AwayFromZero);

      row.Cells["returnQuantityCol"].Value = returnQuantity;
      row.Cells["taxCol"].Value = tax;
      row.Cells["extendedCol"].Value = netPrice + tax;
    }
    /// <summary>
    /// The async void handler only forwards to a method returning Task.
    /// </summary>
    private async void CreateReturnButton_Click(object sender, EventArgs e)
    {
      await CreateReturnButton_ClickImpl(sender, e);
    }

    private async Task CreateReturnButton_ClickImpl(object sender, EventArgs e)
    {
      // Existing entries are discarded only if the user agrees; No sets DialogResult to None so
      // the dialog stays open.
      if (_session.Transaction.Entries.Count > 0)
      {
        if (MessageBox.Show(this, "Do you want to cancel the current transaction?", "lorlaVel POS Connector", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
        {
          DialogResult = DialogResult.None;
          return;
        }
        _session.InitializeTransaction();
      }
      POSTransInfo.InitializeCurrent();

      // Uses the original transaction's customer, or null when it had none.
      CustomerMapping.SetCustomerToTransaction(_session, _client, await GetTransactionCustomerAsync());

      decimal totalTax = 0m;

      for (int i = 0; i < gridEntries.Rows.Count; i++)
      {
        DataGridViewRow row = gridEntries.Rows[i];
        var transLine = (TransactionLine)row.Tag;

        try
        {
          // Lines with a zero original quantity get no entry and keep their ExternalKey unchanged.
          if (transLine.Quantity == 0)
            continue;

          // Entry quantity is the negated return quantity and price the per-unit net after both
          // discounts; with the numbers above, returning 3 gives quantity −3 at 8.50. A return
          // quantity of 0 still creates an entry.
          POSTransactionEntry newEntry = _session.Transaction.CreateEntry(transLine.LookupCode, -(decimal)row.Cells["returnQuantityCol"].Value, 0m,
              transLine.Price - transLine.Discount - (transLine.TransactionDiscount / (transLine.Quantity != 0 ? transLine.Quantity : 1)));

          // ValidateReturn matches session entries back to lines through this key.
          transLine.ExternalKey = newEntry.Key;

          if (!string.IsNullOrEmpty(transLine.ReasonCode))
          {
            var discountReason = _session.GetReasonCode(transLine.ReasonCode);
            newEntry.DiscountReasonCode = discountReason;
          }
          if (!string.IsNullOrEmpty(transLine.ReturnReasonCode))
          {
            var returnReason = _session.GetReasonCode(transLine.ReturnReasonCode);
            newEntry.ReturnReasonCode = returnReason;
          }

          // Tax is summed only for lines whose entry was created; a failed line shows a warning
          // and the loop goes on.
          totalTax += (decimal)row.Cells["taxCol"].Value;
        }
        catch (Exception ex_)
        {
          MessageBox.Show(this, string.Format("Unable to add item {0}. {1}", transLine.LookupCode, ex_.Message), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
      }

      // All line tax becomes one entry of the configured sales tax item at quantity −1 priced at
      // the total.
      if (totalTax != 0m)
      {
        try
        {
          _session.Transaction.CreateEntry(_client.DeviceSettings.SalesTaxLookupCode, -1m, 0m, totalTax);
        }
        catch (Exception ex_)
        {
          MessageBox.Show(this, string.Format("Unable to add item {0}. {1}", _client.DeviceSettings.SalesTaxLookupCode, ex_.Message), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
      }

      // Save off the return so we can pass it to the print manager.  The device device will clear the TransactionReturn
      // in Session.InitializeTransaction so we need to do this before calling Close.
      POSTransInfo.Current.TransReturn = _transReturn;
      // Setting OK before Close lets the caller read the result after the dialog returns.
      DialogResult = DialogResult.OK;
      Close();
    }

    /// <summary>
    /// Gets the customer represented by the transactions CustomerNumber.  If the transaction does not have a
    /// CustomerNumber (not mapped to a customer), null is returned.
    /// </summary>
    /// <returns>The customer related to the transaction returned from lorlaVel, or null if the transaction was not associated with one.</returns>
    private async Task<Customer> GetTransactionCustomerAsync()
    {
      // Null when the returned transaction carries no customer; otherwise converted through the
      // client.
      return _transReturn.Customer == null ? null : await _transReturn.Customer.ToCustomerAsync(_client);
    }

    /// <summary>
    /// Ensures that multi store return is legal by comparing prices and quantities from original transaction.
    /// </summary>
    /// <returns>
    /// true: The transaction is valid to be returned.
    /// false: illegal transaction - a MessageBox was displayed explaining the problem.
    /// </returns>
    public bool ValidateReturn()
    {
      // Remembers the first sales tax entry seen so a second one can be refused.
      POSTransactionEntry taxEntry = null;

      List<TransactionLine> transLines = POSTransInfo.Current.TransReturn.TransactionLines;
      // Rules per entry: one tax line at most; entries not on the receipt may only be sales or
      // zero quantity; matched entries must be returns no larger than the original quantity and
      // priced no higher than the original net per unit.
      foreach (POSTransactionEntry returnedEntry in _session.Transaction.Entries)
      {
        if (returnedEntry.Item.LookupCode == _client.DeviceSettings.SalesTaxLookupCode)
        {
          if (taxEntry != null)
          {
            //cannot have 2 tax lines.
            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", string.Format("Cannot have multiple tax lines - Item '{0}'.", _client.DeviceSettings.SalesTaxLookupCode),
                MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return false;
          }
          taxEntry = returnedEntry;
          continue;
        }

        TransactionLine searchLine = FindTransactionLineByKey(transLines, returnedEntry.Key);

        if (searchLine == null)
        {
          if (returnedEntry.Quantity >= 0)
          {
            continue;
          }
          RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", string.Format("Cannot return item '{0}'.  It was not on the original receipt.", returnedEntry.Item.LookupCode),
              MessageBoxButtons.OK, MessageBoxIcon.Warning);
          return false;
        }
        if (returnedEntry.Quantity > 0)
        {
          RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", string.Format("Cannot change return item '{0}' into a sale.", returnedEntry.Item.LookupCode),
              MessageBoxButtons.OK, MessageBoxIcon.Warning);
          return false;
        }

        // Example: an original quantity of 4 allows entries down to −4; −5 is refused.
        if (-returnedEntry.Quantity > searchLine.Quantity)
        {
          RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", string.Format("Cannot return {0} of item '{1}'.  Original receipt quantity was {2}.", -returnedEntry.Quantity,
              returnedEntry.Item.LookupCode, searchLine.Quantity), MessageBoxButtons.OK, MessageBoxIcon.Warning);
          return false;
        }

        // The original net per unit, figured as when the entry was created; with the numbers above
        // it is 8.50, so a return at 9.00 is refused and a lower price is allowed.
        decimal mgrPricePer = searchLine.Price - searchLine.Discount - (searchLine.TransactionDiscount / (searchLine.Quantity != 0 ? searchLine.Quantity : 1));

        decimal netPricePer = returnedEntry.Price - returnedEntry.Discount;

        if (netPricePer > mgrPricePer)
        {
          RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", string.Format("Cannot return item '{0}' for {1:C}.  Original receipt price was {2:C}.", returnedEntry.Item.LookupCode, netPricePer,
              mgrPricePer), MessageBoxButtons.OK, MessageBoxIcon.Warning);
          return false;
        }
      }

      return true;
    }

    private TransactionLine FindTransactionLineByKey(IList<TransactionLine> lines, string key)
    {
      // Returns the first line whose ExternalKey equals the key, or null when none does.
      return lines.FirstOrDefault(l => l.ExternalKey == key);
    }

    private void SelectStoreButton_Click(object sender, EventArgs e)
    {
      // The dialog is disposed when the block ends; Cancel leaves the store code as it was.
      using (SelectStore selectStore = new SelectStore(_client))
      {
        selectStore.CurrentCode = storeCodeText.Text;

        if (selectStore.ShowDialog(this) == DialogResult.Cancel)
        {
          return;
        }

        // Setting Text raises TextChanged, which updates the accept button and the Get Transaction
        // button.
        storeCodeText.Text = selectStore.SelectedStore.Code;

        transactionText.Focus();
      }
    }

    private void Form_KeyDown(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Escape)
      {
        Close();
      }
    }

    /// <summary>
    /// Esc with no modifier keys closes the form and returning true marks the key as handled; other
    /// keys keep the default dialog handling.
    /// </summary>
    protected override bool ProcessDialogKey(Keys keyData)
    {
      if (ModifierKeys == Keys.None && keyData == Keys.Escape)
      {
        Close();
        return true;
      }
      return base.ProcessDialogKey(keyData);
    }
  }
}
