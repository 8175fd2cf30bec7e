/*
 * Shows a read-only grid of per-product quantities for one frequent buyer program of one customer.
 * The constructor validates the client, the customer id and the program balance, then builds the
 * controls. On Load the form fills in the program code and name, then awaits the product balances
 * from the client's grid service. It fills the grid unless the form was disposed or marked closing
 * while it waited. Any failure other than cancellation shows one message box, and while the form
 * still exists its progress bar and status text are hidden in every outcome.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;
using lorlaVel.Connectors.Grid;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.Core
{
   public partial class ProductBalances : Form
   {
      private readonly ILoyaltyClient                    _client;
      private readonly Guid                              _customerUid;
      private readonly FrequentBuyerProgramBalance _programBalance;
      private          bool                              _formClosing;

      #region Initialize Methods
      /// <summary>
      /// Runs the delegate on the form's UI thread through Invoke and returns its result. It
      /// returns null without calling the delegate when the form is disposed or _formClosing is
      /// set.
      /// </summary>
      private object CheckAndInvoke(Delegate method)
      {
         if (IsDisposed)
         {
            return null;
         }

         if (_formClosing)
         {
            return null;
         }

         return Invoke(method);
      }

      /// <summary>
      /// Arguments are checked before InitializeComponent, so a bad argument throws before any
      /// control is created.
      /// </summary>
      public ProductBalances(ILoyaltyClient client, Guid customerUid, FrequentBuyerProgramBalance balance)
      {
         Guard.NotNull(client, nameof(client));
         // The customer id is rejected when IsEmpty reports it as empty.
         if (customerUid.IsEmpty())
         {
            throw new ArgumentException("Customer id cannot be zero.", "customerId");
         }

         if (balance == null)
         {
            throw new ArgumentNullException(nameof(balance), "Program balance cannot be null");
         }

         _client        = client;
         _customerUid   = customerUid;
         _programBalance = balance;
         InitializeComponent();
      }

      /// <summary>
      /// Declared async void so the Load event can await the service call. The UI thread stays free
      /// during the request, and the code after the await resumes on that thread.
      /// </summary>
      private async void ProductBalances_Load(object sender, EventArgs e)
      {
         programCodeText.Text = _programBalance.RuleCode;
         programNameText.Text = _programBalance.RuleName;

         try
         {
            // With CancellationToken.None the request itself is never cancelled, so closing the
            // form does not stop it.
            var productBalances = await _client.GridService.CustomerResource
                                               .GetFrequentBuyerProductBalancesAsync(_customerUid, _programBalance.RuleUid, CancellationToken.None);

            // The form can be closed or disposed during the await, and touching its controls then
            // would fail, so the result is dropped.
            if (IsDisposed || _formClosing)
            {
               return;
            }

            LoadProductBalanceDataImpl(productBalances);
         }
         catch (OperationCanceledException)
         {
            // nothing to do
         }
         catch (Exception)
         {
            // Any failure other than cancellation shows one message, owned by this form, while it
            // still exists.
            if (IsDisposed)
            {
               return;
            }

            MessageBox.Show(this,
                            "An error occured while contacting lorlaVel.",
                            "POS Connector for RMS",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
         }
         finally
         {
            // Runs after success, cancellation or error alike, but is skipped once the form is
            // disposed.
            if (!IsDisposed)
            {
               CloseProgress();
            }
         }
      }

      private void CloseProgress()
      {
         statusLabel.Visible = false;
         progressBar.Visible = false;
      }

      private delegate void LoadProductBalanceDataDelegate();

      /// <summary>
      /// Rows are built by hand: the old rows and selection are cleared, then one row is added per
      /// balance, with cells in column order id, lookup code, name and quantity. Each row's Tag
      /// keeps the whole balance object.
      /// </summary>
      private void LoadProductBalanceDataImpl(IEnumerable<FrequentBuyerProductBalance> balances)
      {
         productBalancesGrid.Rows.Clear();
         productBalancesGrid.ClearSelection();

         foreach (var balance in balances)
         {
            var row = new DataGridViewRow();
            row.CreateCells(productBalancesGrid);

            row.Cells[ 0 ].Value = balance.ProductUid;
            row.Cells[ 1 ].Value = balance.ProductCode;
            row.Cells[ 2 ].Value = balance.ProductName;
            row.Cells[ 3 ].Value = balance.Quantity;
            row.Tag              = balance;

            productBalancesGrid.Rows.Add(row);
         }

         // Re-sorts on the column last sorted, in the same direction, so a reload keeps the user's
         // ordering. For example, a grid sorted by quantity descending stays descending.
         if (productBalancesGrid.SortedColumn != null)
         {
            productBalancesGrid.Sort(productBalancesGrid.SortedColumn,
                                     productBalancesGrid.SortOrder == SortOrder.Ascending
                                        ? ListSortDirection.Ascending
                                        : ListSortDirection.Descending);
         }
      }
      #endregion

      #region Event Methods
      private void ProductBalances_KeyPress(object sender, KeyPressEventArgs e)
      {
         // Character 27 is Escape, and marking it handled stops further processing of the key
         // before Close.
         if (e.KeyChar != 27) return; // escape

         e.Handled = true;
         Close();
      }
      #endregion
   }
}
