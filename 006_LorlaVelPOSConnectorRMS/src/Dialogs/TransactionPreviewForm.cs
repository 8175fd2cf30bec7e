/*
 * Shows a calculated cart read-only: when the form loads, each cart line becomes a grid row, and
 * the lines' extended prices are summed into the subtotal label. CalculatedCart has to be set
 * before the form loads; if it is left null, the grid stays empty and the subtotal reads zero.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Connectors.LoyaltyEngine.Entities;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
  /// <summary>
  /// Read-only preview of a calculated cart, one row per line, with the subtotal of the extended
  /// prices (quantity times net price, tax not included).
  /// </summary>
  public class TransactionPreviewForm : Form
  {
    private readonly ILoyaltyClient _client;

    internal DataGridView gridLines;
    internal Label lblSubTotal;
    internal Button btnClose;

    public TransactionPreviewForm(ILoyaltyClient client)
    {
      Guard.NotNull(client, nameof(client));
      _client = client;
      InitializeComponent();
    }

    public CalculatedCart CalculatedCart { get; set; }

    private void TransactionPreviewForm_Load(object sender, EventArgs e)
    {
      decimal subtotal = 0;
      foreach (var line in CalculatedCart?.Cart?.Lines ?? Enumerable.Empty<CartLine>())
      {
        // For example, quantity 2 at a net price of 4.50 gives 9.00.
        var extended = line.Quantity * line.NetPrice;
        // The discounts are negated so they show as deductions, and the cell order must match the
        // columns added in InitializeComponent.
        gridLines.Rows.Add(line.ProductName, line.Quantity, line.Price.ToString("C"), line.SalePrice.ToString("C"),
          (-line.Discount).ToString("C"), (-line.OrderDiscount).ToString("C"), extended.ToString("C"));
        subtotal += extended;
      }
      lblSubTotal.Text = "Subtotal: " + subtotal.ToString("C");
    }

    private void InitializeComponent()
    {
      this.gridLines = new System.Windows.Forms.DataGridView();
      this.lblSubTotal = new System.Windows.Forms.Label();
      this.btnClose = new System.Windows.Forms.Button();
      ((System.ComponentModel.ISupportInitialize)(this.gridLines)).BeginInit();
      this.SuspendLayout();
      this.gridLines.AllowUserToAddRows = false;
      this.gridLines.AllowUserToDeleteRows = false;
      this.gridLines.ReadOnly = true;
      this.gridLines.Location = new System.Drawing.Point(12, 12);
      this.gridLines.Name = "gridLines";
      this.gridLines.Size = new System.Drawing.Size(740, 300);
      this.gridLines.Columns.Add("Description", "Description");
      this.gridLines.Columns.Add("Quantity", "Quantity");
      this.gridLines.Columns.Add("Price", "Price");
      this.gridLines.Columns.Add("SalePrice", "Sale Price");
      this.gridLines.Columns.Add("Discount", "Discount");
      this.gridLines.Columns.Add("OrderDiscount", "Order Discount");
      this.gridLines.Columns.Add("ExtendedPrice", "Extended");
      this.lblSubTotal.Location = new System.Drawing.Point(12, 324);
      this.lblSubTotal.Name = "lblSubTotal";
      this.lblSubTotal.Size = new System.Drawing.Size(300, 20);
      this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnClose.Location = new System.Drawing.Point(657, 320);
      this.btnClose.Name = "btnClose";
      this.btnClose.Size = new System.Drawing.Size(95, 32);
      this.btnClose.Text = "&Close";
      this.CancelButton = this.btnClose;
      this.ClientSize = new System.Drawing.Size(764, 364);
      this.Controls.Add(this.gridLines);
      this.Controls.Add(this.lblSubTotal);
      this.Controls.Add(this.btnClose);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.Name = "TransactionPreviewForm";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Transaction Preview";
      this.Load += new System.EventHandler(this.TransactionPreviewForm_Load);
      ((System.ComponentModel.ISupportInitialize)(this.gridLines)).EndInit();
      this.ResumeLayout(false);
    }
  }
}
