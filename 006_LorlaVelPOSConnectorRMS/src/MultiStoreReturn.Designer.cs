namespace LorlaVel.POSConnector.RMS
{
  partial class MultiStoreReturn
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MultiStoreReturn));
      this.statusBar = new System.Windows.Forms.StatusStrip();
      this.progressBar = new System.Windows.Forms.ToolStripProgressBar();
      this.statusLabel = new System.Windows.Forms.ToolStripStatusLabel();
      this.getTransactionButton = new System.Windows.Forms.Button();
      this.transactionText = new System.Windows.Forms.TextBox();
      this.transactionLabel = new System.Windows.Forms.Label();
      this.selectStoreButton = new System.Windows.Forms.Button();
      this.storeCodeText = new System.Windows.Forms.TextBox();
      this.storeCodeLabel = new System.Windows.Forms.Label();
      this.gridEntries = new System.Windows.Forms.DataGridView();
      this.lookupCodeCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.descriptionCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.quantityCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.returnQuantityCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.priceCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.discountCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.taxCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.extendedCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.reasonCol = new System.Windows.Forms.DataGridViewComboBoxColumn();
      this.cancelButton = new System.Windows.Forms.Button();
      this.createReturnButton = new System.Windows.Forms.Button();
      this.tenderLabel = new System.Windows.Forms.Label();
      this.tenderText = new System.Windows.Forms.TextBox();
      this.statusBar.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.gridEntries)).BeginInit();
      this.SuspendLayout();
      // 
      // statusBar
      // 
      this.statusBar.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.progressBar,
            this.statusLabel});
      this.statusBar.Location = new System.Drawing.Point(0, 433);
      this.statusBar.Name = "statusBar";
      this.statusBar.Padding = new System.Windows.Forms.Padding(1, 0, 16, 0);
      this.statusBar.Size = new System.Drawing.Size(780, 22);
      this.statusBar.TabIndex = 9;
      this.statusBar.Text = "StatusStrip1";
      // 
      // progressBar
      // 
      this.progressBar.Enabled = false;
      this.progressBar.Name = "progressBar";
      this.progressBar.Size = new System.Drawing.Size(117, 20);
      this.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
      this.progressBar.Visible = false;
      // 
      // statusLabel
      // 
      this.statusLabel.Name = "statusLabel";
      this.statusLabel.Size = new System.Drawing.Size(120, 17);
      this.statusLabel.Text = "ToolStripStatusLabel1";
      this.statusLabel.Visible = false;
      // 
      // getTransactionButton
      // 
      this.getTransactionButton.Enabled = false;
      this.getTransactionButton.Location = new System.Drawing.Point(541, 22);
      this.getTransactionButton.Name = "getTransactionButton";
      this.getTransactionButton.Size = new System.Drawing.Size(110, 38);
      this.getTransactionButton.TabIndex = 4;
      this.getTransactionButton.Text = "Get Transaction";
      this.getTransactionButton.UseVisualStyleBackColor = true;
      this.getTransactionButton.Click += new System.EventHandler(this.GetTransactionButton_Click);
      // 
      // transactionText
      // 
      this.transactionText.Location = new System.Drawing.Point(381, 30);
      this.transactionText.Name = "transactionText";
      this.transactionText.Size = new System.Drawing.Size(146, 23);
      this.transactionText.TabIndex = 3;
      this.transactionText.TextChanged += new System.EventHandler(this.Text_TextChanged);
      this.transactionText.Enter += new System.EventHandler(this.Text_Enter);
      this.transactionText.Leave += new System.EventHandler(this.Text_Leave);
      // 
      // transactionLabel
      // 
      this.transactionLabel.AutoSize = true;
      this.transactionLabel.Location = new System.Drawing.Point(251, 33);
      this.transactionLabel.Name = "transactionLabel";
      this.transactionLabel.Size = new System.Drawing.Size(124, 16);
      this.transactionLabel.TabIndex = 2;
      this.transactionLabel.Text = "Transaction Number";
      // 
      // selectStoreButton
      // 
      this.selectStoreButton.Location = new System.Drawing.Point(657, 22);
      this.selectStoreButton.Name = "selectStoreButton";
      this.selectStoreButton.Size = new System.Drawing.Size(110, 38);
      this.selectStoreButton.TabIndex = 5;
      this.selectStoreButton.Text = "Select Store";
      this.selectStoreButton.UseVisualStyleBackColor = true;
      this.selectStoreButton.Click += new System.EventHandler(this.SelectStoreButton_Click);
      // 
      // storeCodeText
      // 
      this.storeCodeText.Location = new System.Drawing.Point(99, 31);
      this.storeCodeText.Name = "storeCodeText";
      this.storeCodeText.Size = new System.Drawing.Size(146, 23);
      this.storeCodeText.TabIndex = 1;
      this.storeCodeText.TextChanged += new System.EventHandler(this.Text_TextChanged);
      this.storeCodeText.Enter += new System.EventHandler(this.Text_Enter);
      this.storeCodeText.Leave += new System.EventHandler(this.Text_Leave);
      // 
      // storeCodeLabel
      // 
      this.storeCodeLabel.AutoSize = true;
      this.storeCodeLabel.Location = new System.Drawing.Point(21, 34);
      this.storeCodeLabel.Name = "storeCodeLabel";
      this.storeCodeLabel.Size = new System.Drawing.Size(72, 16);
      this.storeCodeLabel.TabIndex = 0;
      this.storeCodeLabel.Text = "Store Code";
      // 
      // gridEntries
      // 
      this.gridEntries.AllowUserToAddRows = false;
      this.gridEntries.AllowUserToDeleteRows = false;
      this.gridEntries.AllowUserToOrderColumns = true;
      this.gridEntries.AllowUserToResizeRows = false;
      this.gridEntries.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.gridEntries.BackgroundColor = System.Drawing.Color.White;
      this.gridEntries.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.gridEntries.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.lookupCodeCol,
            this.descriptionCol,
            this.quantityCol,
            this.returnQuantityCol,
            this.priceCol,
            this.discountCol,
            this.taxCol,
            this.extendedCol,
            this.reasonCol});
      this.gridEntries.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
      this.gridEntries.Location = new System.Drawing.Point(11, 77);
      this.gridEntries.MultiSelect = false;
      this.gridEntries.Name = "gridEntries";
      this.gridEntries.RowHeadersVisible = false;
      this.gridEntries.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
      this.gridEntries.Size = new System.Drawing.Size(756, 300);
      this.gridEntries.StandardTab = true;
      this.gridEntries.TabIndex = 6;
      this.gridEntries.CellValidated += new System.Windows.Forms.DataGridViewCellEventHandler(this.GridEntries_CellValidated);
      this.gridEntries.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.GridEntries_CellValidating);
      // 
      // lookupCodeCol
      // 
      this.lookupCodeCol.HeaderText = "LookupCode";
      this.lookupCodeCol.Name = "lookupCodeCol";
      this.lookupCodeCol.ReadOnly = true;
      // 
      // descriptionCol
      // 
      this.descriptionCol.HeaderText = "Description";
      this.descriptionCol.Name = "descriptionCol";
      this.descriptionCol.ReadOnly = true;
      this.descriptionCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.descriptionCol.Width = 250;
      // 
      // quantityCol
      // 
      this.quantityCol.HeaderText = "Quantity";
      this.quantityCol.Name = "quantityCol";
      this.quantityCol.ReadOnly = true;
      this.quantityCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.quantityCol.Width = 70;
      // 
      // returnQuantityCol
      // 
      this.returnQuantityCol.HeaderText = "Return Quantity";
      this.returnQuantityCol.Name = "returnQuantityCol";
      this.returnQuantityCol.Width = 70;
      // 
      // priceCol
      // 
      this.priceCol.HeaderText = "Price";
      this.priceCol.Name = "priceCol";
      this.priceCol.ReadOnly = true;
      this.priceCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.priceCol.Width = 70;
      // 
      // discountCol
      // 
      this.discountCol.HeaderText = "Discount";
      this.discountCol.Name = "discountCol";
      this.discountCol.ReadOnly = true;
      this.discountCol.Width = 70;
      // 
      // taxCol
      // 
      this.taxCol.HeaderText = "Tax";
      this.taxCol.Name = "taxCol";
      this.taxCol.ReadOnly = true;
      this.taxCol.Resizable = System.Windows.Forms.DataGridViewTriState.True;
      this.taxCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.taxCol.Width = 50;
      // 
      // extendedCol
      // 
      this.extendedCol.HeaderText = "Extended";
      this.extendedCol.Name = "extendedCol";
      this.extendedCol.ReadOnly = true;
      this.extendedCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.extendedCol.Width = 70;
      // 
      // reasonCol
      // 
      this.reasonCol.HeaderText = "Reason";
      this.reasonCol.Name = "reasonCol";
      // 
      // cancelButton
      // 
      this.cancelButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.cancelButton.Location = new System.Drawing.Point(692, 383);
      this.cancelButton.Name = "cancelButton";
      this.cancelButton.Size = new System.Drawing.Size(75, 38);
      this.cancelButton.TabIndex = 8;
      this.cancelButton.Text = "Cancel";
      this.cancelButton.UseVisualStyleBackColor = true;
      // 
      // createReturnButton
      // 
      this.createReturnButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.createReturnButton.Enabled = false;
      this.createReturnButton.Location = new System.Drawing.Point(576, 383);
      this.createReturnButton.Name = "createReturnButton";
      this.createReturnButton.Size = new System.Drawing.Size(110, 38);
      this.createReturnButton.TabIndex = 7;
      this.createReturnButton.Text = "Create Return";
      this.createReturnButton.UseVisualStyleBackColor = true;
      this.createReturnButton.Click += new System.EventHandler(this.CreateReturnButton_Click);
      // 
      // tenderLabel
      // 
      this.tenderLabel.AutoSize = true;
      this.tenderLabel.Location = new System.Drawing.Point(12, 394);
      this.tenderLabel.Name = "tenderLabel";
      this.tenderLabel.Size = new System.Drawing.Size(54, 16);
      this.tenderLabel.TabIndex = 10;
      this.tenderLabel.Text = "Tender:";
      // 
      // tenderText
      // 
      this.tenderText.Location = new System.Drawing.Point(72, 391);
      this.tenderText.Name = "tenderText";
      this.tenderText.ReadOnly = true;
      this.tenderText.Size = new System.Drawing.Size(291, 23);
      this.tenderText.TabIndex = 11;
      // 
      // MultiStoreReturn
      // 
      this.AcceptButton = this.selectStoreButton;
      this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(780, 455);
      this.ControlBox = false;
      this.Controls.Add(this.tenderText);
      this.Controls.Add(this.tenderLabel);
      this.Controls.Add(this.gridEntries);
      this.Controls.Add(this.cancelButton);
      this.Controls.Add(this.createReturnButton);
      this.Controls.Add(this.getTransactionButton);
      this.Controls.Add(this.transactionText);
      this.Controls.Add(this.transactionLabel);
      this.Controls.Add(this.selectStoreButton);
      this.Controls.Add(this.storeCodeText);
      this.Controls.Add(this.storeCodeLabel);
      this.Controls.Add(this.statusBar);
      this.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.KeyPreview = true;
      this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
      this.Name = "MultiStoreReturn";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Multi-Store Return";
      this.Load += new System.EventHandler(this.MultiStoreReturn_Load);
      this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MultiStoreReturn_KeyPress);
      this.statusBar.ResumeLayout(false);
      this.statusBar.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.gridEntries)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion

    internal System.Windows.Forms.StatusStrip statusBar;
    internal System.Windows.Forms.ToolStripProgressBar progressBar;
    internal System.Windows.Forms.ToolStripStatusLabel statusLabel;
    internal System.Windows.Forms.Button getTransactionButton;
    internal System.Windows.Forms.TextBox transactionText;
    internal System.Windows.Forms.Label transactionLabel;
    internal System.Windows.Forms.Button selectStoreButton;
    internal System.Windows.Forms.TextBox storeCodeText;
    internal System.Windows.Forms.Label storeCodeLabel;
    private System.Windows.Forms.DataGridView gridEntries;
    internal System.Windows.Forms.Button cancelButton;
    internal System.Windows.Forms.Button createReturnButton;
    private System.Windows.Forms.DataGridViewTextBoxColumn lookupCodeCol;
    private System.Windows.Forms.DataGridViewTextBoxColumn descriptionCol;
    private System.Windows.Forms.DataGridViewTextBoxColumn quantityCol;
    private System.Windows.Forms.DataGridViewTextBoxColumn returnQuantityCol;
    private System.Windows.Forms.DataGridViewTextBoxColumn priceCol;
    private System.Windows.Forms.DataGridViewTextBoxColumn discountCol;
    private System.Windows.Forms.DataGridViewTextBoxColumn taxCol;
    private System.Windows.Forms.DataGridViewTextBoxColumn extendedCol;
    private System.Windows.Forms.DataGridViewComboBoxColumn reasonCol;
    private System.Windows.Forms.Label tenderLabel;
    private System.Windows.Forms.TextBox tenderText;
  }
}
