/*
 * A modal prompt whose three buttons close it through their own DialogResult values; Enter means
 * Send (Yes) and Escape means Cancel.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Asks whether to send a digital receipt: Yes with the address entered, No for none, Cancel to
  /// go back.
  /// </summary>
  public class DigitalReceiptEmail : Form
  {
    internal Label lblEmail;
    internal TextBox txtEmail;
    internal Button btnYes;
    internal Button btnNo;
    internal Button btnCancel;

    public DigitalReceiptEmail()
    {
      InitializeComponent();
    }

    public string ReceiptEmail
    {
      // Trimmed when read, so an entry of only spaces reads as empty; the address is not checked
      // here.
      get { return txtEmail.Text.Trim(); }
      set { txtEmail.Text = value; }
    }

    private void InitializeComponent()
    {
      this.lblEmail = new System.Windows.Forms.Label();
      this.txtEmail = new System.Windows.Forms.TextBox();
      this.btnYes = new System.Windows.Forms.Button();
      this.btnNo = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.SuspendLayout();
      this.lblEmail.Location = new System.Drawing.Point(20, 22);
      this.lblEmail.Name = "lblEmail";
      this.lblEmail.Size = new System.Drawing.Size(320, 20);
      this.lblEmail.Text = "Send a digital receipt to:";
      this.txtEmail.Location = new System.Drawing.Point(20, 48);
      this.txtEmail.Name = "txtEmail";
      this.txtEmail.Size = new System.Drawing.Size(320, 22);
      this.txtEmail.TabIndex = 0;
      this.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
      this.btnYes.Location = new System.Drawing.Point(40, 86);
      this.btnYes.Name = "btnYes";
      this.btnYes.Size = new System.Drawing.Size(95, 32);
      this.btnYes.TabIndex = 1;
      this.btnYes.Text = "&Send";
      this.btnNo.DialogResult = System.Windows.Forms.DialogResult.No;
      this.btnNo.Location = new System.Drawing.Point(145, 86);
      this.btnNo.Name = "btnNo";
      this.btnNo.Size = new System.Drawing.Size(95, 32);
      this.btnNo.TabIndex = 2;
      this.btnNo.Text = "&No Receipt";
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Location = new System.Drawing.Point(250, 86);
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Size = new System.Drawing.Size(95, 32);
      this.btnCancel.TabIndex = 3;
      this.btnCancel.Text = "&Cancel";
      this.AcceptButton = this.btnYes;
      this.CancelButton = this.btnCancel;
      this.ClientSize = new System.Drawing.Size(365, 135);
      this.Controls.Add(this.lblEmail);
      this.Controls.Add(this.txtEmail);
      this.Controls.Add(this.btnYes);
      this.Controls.Add(this.btnNo);
      this.Controls.Add(this.btnCancel);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "DigitalReceiptEmail";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Digital Receipt";
      this.ResumeLayout(false);
    }
  }
}
