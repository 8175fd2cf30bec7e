namespace LorlaVel.POSConnector.RMS.Dialogs
{
  partial class TenderTransactionProcessing
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TenderTransactionProcessing));
      this.btnClose = new System.Windows.Forms.Button();
      this.dgvTransList = new System.Windows.Forms.DataGridView();
      this.Type = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colAction = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colAmount = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colBalance = new System.Windows.Forms.DataGridViewTextBoxColumn();
      ((System.ComponentModel.ISupportInitialize)(this.dgvTransList)).BeginInit();
      this.SuspendLayout();
      // 
      // btnClose
      // 
      this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnClose.Enabled = false;
      this.btnClose.Location = new System.Drawing.Point(500, 335);
      this.btnClose.Name = "btnClose";
      this.btnClose.Size = new System.Drawing.Size(92, 40);
      this.btnClose.TabIndex = 3;
      this.btnClose.Text = "Close";
      this.btnClose.UseVisualStyleBackColor = true;
      // 
      // dgvTransList
      // 
      this.dgvTransList.AllowUserToAddRows = false;
      this.dgvTransList.AllowUserToDeleteRows = false;
      this.dgvTransList.BackgroundColor = System.Drawing.SystemColors.Window;
      this.dgvTransList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.dgvTransList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Type,
            this.colNumber,
            this.colAction,
            this.colAmount,
            this.colStatus,
            this.colBalance});
      this.dgvTransList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
      this.dgvTransList.Location = new System.Drawing.Point(24, 13);
      this.dgvTransList.MultiSelect = false;
      this.dgvTransList.Name = "dgvTransList";
      this.dgvTransList.ReadOnly = true;
      this.dgvTransList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
      this.dgvTransList.Size = new System.Drawing.Size(568, 312);
      this.dgvTransList.TabIndex = 2;
      // 
      // Type
      // 
      this.Type.HeaderText = "Type";
      this.Type.Name = "Type";
      this.Type.ReadOnly = true;
      // 
      // colNumber
      // 
      this.colNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
      this.colNumber.HeaderText = "Number";
      this.colNumber.Name = "colNumber";
      this.colNumber.ReadOnly = true;
      // 
      // colAction
      // 
      this.colAction.HeaderText = "Action";
      this.colAction.Name = "colAction";
      this.colAction.ReadOnly = true;
      this.colAction.Width = 80;
      // 
      // colAmount
      // 
      this.colAmount.HeaderText = "Amount";
      this.colAmount.Name = "colAmount";
      this.colAmount.ReadOnly = true;
      this.colAmount.Width = 80;
      // 
      // colStatus
      // 
      this.colStatus.HeaderText = "Status";
      this.colStatus.Name = "colStatus";
      this.colStatus.ReadOnly = true;
      this.colStatus.Width = 80;
      // 
      // colBalance
      // 
      this.colBalance.HeaderText = "Balance";
      this.colBalance.Name = "colBalance";
      this.colBalance.ReadOnly = true;
      this.colBalance.Width = 80;
      // 
      // TenderTransactionProcessing
      // 
      this.AcceptButton = this.btnClose;
      this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.btnClose;
      this.ClientSize = new System.Drawing.Size(617, 388);
      this.ControlBox = false;
      this.Controls.Add(this.btnClose);
      this.Controls.Add(this.dgvTransList);
      this.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "TenderTransactionProcessing";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Gift & Loyalty Processing";
      this.Load += new System.EventHandler(this.TenderTransactionProcessing_Load);
      ((System.ComponentModel.ISupportInitialize)(this.dgvTransList)).EndInit();
      this.ResumeLayout(false);

    }

    #endregion

    internal System.Windows.Forms.Button btnClose;
    internal System.Windows.Forms.DataGridView dgvTransList;
    private System.Windows.Forms.DataGridViewTextBoxColumn Type;
    private System.Windows.Forms.DataGridViewTextBoxColumn colNumber;
    private System.Windows.Forms.DataGridViewTextBoxColumn colAction;
    private System.Windows.Forms.DataGridViewTextBoxColumn colAmount;
    private System.Windows.Forms.DataGridViewTextBoxColumn colStatus;
    private System.Windows.Forms.DataGridViewTextBoxColumn colBalance;
  }
}
