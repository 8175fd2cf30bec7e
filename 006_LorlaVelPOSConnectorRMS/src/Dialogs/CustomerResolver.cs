/*
 * Resolves the RMS account number to one loyalty customer while a small progress dialog is shown,
 * then closes the dialog with OK only on success. The search runs synchronously in Load, and the
 * number of matches decides the path: none gives NotFound with a message, one is taken as it is,
 * and several open a picker whose choice, or lack of one, sets Resolved or Cancelled. Callers set
 * AccountNumber before showing the dialog and read Resolution afterwards.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
  /// <summary>
  /// Looks up the loyalty customers whose code is the RMS account number. One is resolved at
  /// once; several are offered to the cashier to choose from. The dialog closes itself.
  /// </summary>
  public class CustomerResolver : Form
  {
    private readonly ILoyaltyClient _client;
    private Label lblProgress;

    public CustomerResolver(ILoyaltyClient client)
    {
      Guard.NotNull(client, nameof(client));
      _client = client;
      // Created here so that callers can read Resolution even if Load never runs.
      Resolution = new CustomerResolution();
      InitializeComponent();
    }

    public string AccountNumber { get; set; }
    public CustomerResolution Resolution { get; private set; }

    /// <summary>
    /// Searches without awaiting on the dialog's thread: hooks show this dialog from inside
    /// AsyncHelper.RunSync too, where no message loop would run a continuation posted back.
    /// </summary>
    private void CustomerResolver_Load(object sender, EventArgs e)
    {
      try
      {
        // A null search result counts as an empty list and so ends as NotFound.
        var customers = AsyncHelper.RunSync(() => _client.LoyaltyService.CustomerResource.SearchAsync(AccountNumber))?.ToList() ?? new List<Customer>();
        if (customers.Count == 0)
        {
          Resolution.Status = CustomerResolution.ResolutionStatus.NotFound;
          Resolution.Message = $"No lorlaVel customer has the account number {AccountNumber}.";
        }
        else if (customers.Count == 1)
        {
          Resolve(customers[0]);
        }
        else
        {
          using (var duplicates = new LoyaltyDuplicateCustomerResolution())
          {
            duplicates.DuplicateCustomers = customers;
            // Closing the picker with OK but no customer chosen counts as Cancelled, the same as
            // dismissing it.
            if (duplicates.ShowDialog(this) == DialogResult.OK && duplicates.ExistingCustomer != null)
              Resolve(duplicates.ExistingCustomer);
            else
              Resolution.Status = CustomerResolution.ResolutionStatus.Cancelled;
          }
        }
      }
      catch (Exception ex)
      {
        // Failures from the search and from the picker both end here, with the exception text
        // added to the message.
        Resolution.Status = CustomerResolution.ResolutionStatus.Error;
        Resolution.Message = $"Unable to find the lorlaVel customer {AccountNumber}. {ex.Message}";
      }
      // NotFound, Cancelled and Error all return Cancel, so callers tell them apart through
      // Resolution.Status.
      DialogResult = Resolution.Status == CustomerResolution.ResolutionStatus.Resolved ? DialogResult.OK : DialogResult.Cancel;
      Close();
    }

    private void Resolve(Customer customer)
    {
      Resolution.Status = CustomerResolution.ResolutionStatus.Resolved;
      Resolution.Customer = customer;
    }

    private void InitializeComponent()
    {
      this.lblProgress = new System.Windows.Forms.Label();
      this.SuspendLayout();
      this.lblProgress.Location = new System.Drawing.Point(24, 24);
      this.lblProgress.Name = "lblProgress";
      this.lblProgress.Size = new System.Drawing.Size(297, 20);
      this.lblProgress.Text = "Finding the lorlaVel customer...";
      this.ClientSize = new System.Drawing.Size(340, 70);
      this.ControlBox = false;
      this.Controls.Add(this.lblProgress);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.Name = "CustomerResolver";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel POS Connector";
      this.Load += new System.EventHandler(this.CustomerResolver_Load);
      this.ResumeLayout(false);
    }
  }
}
