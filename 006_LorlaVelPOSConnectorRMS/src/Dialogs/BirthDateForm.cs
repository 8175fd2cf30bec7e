/*
 * Sets the birth date on the client's current customer object and saves it through the loyalty
 * service, waiting synchronously; a saved customer returned by the service then replaces the
 * current customer.
 */
using System;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Asks for the current customer's birth date and saves it with the customer. A failed save
  /// only warns: the date stays on the current customer and the dialog still closes with OK.
  /// </summary>
  public class BirthDateForm : Form
  {
    private readonly ILoyaltyClient _client;

    internal Label lblBirthDate;
    internal DateTimePicker dtpBirthDate;
    internal Button btnOK;
    internal Button btnCancel;

    public BirthDateForm(ILoyaltyClient client)
    {
      Guard.NotNull(client, nameof(client));
      _client = client;
      InitializeComponent();
    }

    public DateTime BirthDate
    {
      // The time of day is dropped, so the value read is the picked day at midnight.
      get { return dtpBirthDate.Value.Date; }
      set { dtpBirthDate.Value = value; }
    }

    private void btnOK_Click(object sender, EventArgs e)
    {
      // Without a current customer nothing is saved, and OK still closes the dialog with OK.
      var customer = _client.CurrentCustomer;
      if (customer != null)
      {
        // The date is written to the shared customer object before the save, which is why it stays
        // there when the save fails.
        customer.BirthDate = BirthDate;
        try
        {
          var saved = AsyncHelper.RunSync(() => _client.LoyaltyService.CustomerResource.SaveAsync(new SaveCustomerCommand { Uid = Guid.NewGuid(), Customer = customer }));
          if (saved?.Entity != null)
            _client.SetCurrentCustomer(saved.Entity);
        }
        catch (Exception ex)
        {
          MessageBox.Show(this, $"Unable to update birthdate. {ex.Message}", HookProcessing.BaseHook.ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
      }
      DialogResult = DialogResult.OK;
      Close();
    }

    private void InitializeComponent()
    {
      this.lblBirthDate = new System.Windows.Forms.Label();
      this.dtpBirthDate = new System.Windows.Forms.DateTimePicker();
      this.btnOK = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.SuspendLayout();
      this.lblBirthDate.Location = new System.Drawing.Point(20, 22);
      this.lblBirthDate.Name = "lblBirthDate";
      this.lblBirthDate.Size = new System.Drawing.Size(260, 20);
      this.lblBirthDate.Text = "The customer's birth date is required:";
      this.dtpBirthDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
      this.dtpBirthDate.Location = new System.Drawing.Point(20, 50);
      this.dtpBirthDate.Name = "dtpBirthDate";
      this.dtpBirthDate.Size = new System.Drawing.Size(150, 22);
      this.dtpBirthDate.TabIndex = 0;
      this.btnOK.Location = new System.Drawing.Point(80, 90);
      this.btnOK.Name = "btnOK";
      this.btnOK.Size = new System.Drawing.Size(95, 32);
      this.btnOK.TabIndex = 1;
      this.btnOK.Text = "&OK";
      this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Location = new System.Drawing.Point(185, 90);
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Size = new System.Drawing.Size(95, 32);
      this.btnCancel.TabIndex = 2;
      this.btnCancel.Text = "&Cancel";
      this.AcceptButton = this.btnOK;
      this.CancelButton = this.btnCancel;
      this.ClientSize = new System.Drawing.Size(300, 140);
      this.Controls.Add(this.lblBirthDate);
      this.Controls.Add(this.dtpBirthDate);
      this.Controls.Add(this.btnOK);
      this.Controls.Add(this.btnCancel);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "BirthDateForm";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Birth Date";
      this.ResumeLayout(false);
    }
  }
}
