using System;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
   public partial class ProductBalances
   {
      /// <summary>
      /// Required designer variable.
      /// </summary>
      private System.ComponentModel.IContainer components;

      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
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
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProductBalances));
         this.programCodeLabel      = new System.Windows.Forms.Label();
         this.programCodeText       = new System.Windows.Forms.TextBox();
         this.programNameText       = new System.Windows.Forms.TextBox();
         this.programNameLabel      = new System.Windows.Forms.Label();
         this.productBalancesGrid   = new System.Windows.Forms.DataGridView();
         this.productIdCol          = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.lookupCodeCol         = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.productNameCol        = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.quantityCol           = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.closeButton           = new System.Windows.Forms.Button();
         this.statusBar             = new System.Windows.Forms.StatusStrip();
         this.progressBar           = new System.Windows.Forms.ToolStripProgressBar();
         this.statusLabel           = new System.Windows.Forms.ToolStripStatusLabel();
         ((System.ComponentModel.ISupportInitialize)(this.productBalancesGrid)).BeginInit();
         this.statusBar.SuspendLayout();
         this.SuspendLayout();
         // 
         // programCodeLabel
         // 
         this.programCodeLabel.AutoSize = true;
         this.programCodeLabel.Location = new System.Drawing.Point(35, 26);
         this.programCodeLabel.Name = "programCodeLabel";
         this.programCodeLabel.Size = new System.Drawing.Size(84, 14);
         this.programCodeLabel.TabIndex = 0;
         this.programCodeLabel.Text = "Program Code";
         // 
         // programCodeText
         // 
         this.programCodeText.Location = new System.Drawing.Point(125, 23);
         this.programCodeText.Name = "programCodeText";
         this.programCodeText.ReadOnly = true;
         this.programCodeText.Size = new System.Drawing.Size(128, 22);
         this.programCodeText.TabIndex = 1;
         // 
         // programNameText
         // 
         this.programNameText.Location = new System.Drawing.Point(382, 23);
         this.programNameText.Name = "programNameText";
         this.programNameText.ReadOnly = true;
         this.programNameText.Size = new System.Drawing.Size(258, 22);
         this.programNameText.TabIndex = 3;
         // 
         // programNameLabel
         // 
         this.programNameLabel.AutoSize = true;
         this.programNameLabel.Location = new System.Drawing.Point(289, 26);
         this.programNameLabel.Name = "programNameLabel";
         this.programNameLabel.Size = new System.Drawing.Size(87, 14);
         this.programNameLabel.TabIndex = 2;
         this.programNameLabel.Text = "Program Name";
         // 
         // productBalancesGrid
         // 
         this.productBalancesGrid.AllowUserToAddRows = false;
         this.productBalancesGrid.AllowUserToDeleteRows = false;
         this.productBalancesGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
         this.productBalancesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
         this.productBalancesGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.productIdCol,
            this.lookupCodeCol,
            this.productNameCol,
            this.quantityCol});
         this.productBalancesGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
         this.productBalancesGrid.Location = new System.Drawing.Point(38, 72);
         this.productBalancesGrid.Name = "productBalancesGrid";
         this.productBalancesGrid.ReadOnly = true;
         this.productBalancesGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
         this.productBalancesGrid.ShowEditingIcon = false;
         this.productBalancesGrid.Size = new System.Drawing.Size(602, 190);
         this.productBalancesGrid.TabIndex = 4;
         // 
         // productIdCol
         // 
         this.productIdCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         this.productIdCol.DataPropertyName = "Id";
         this.productIdCol.HeaderText = "Product ID";
         this.productIdCol.Name = "productIdCol";
         this.productIdCol.ReadOnly = true;
         this.productIdCol.Visible = false;
         this.productIdCol.Width = 91;
         // 
         // lookupCodeCol
         // 
         this.lookupCodeCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         this.lookupCodeCol.DataPropertyName = "LookupCode";
         this.lookupCodeCol.HeaderText = "Product Lookup Code";
         this.lookupCodeCol.Name = "lookupCodeCol";
         this.lookupCodeCol.ReadOnly = true;
         this.lookupCodeCol.Width = 113;
         // 
         // productNameCol
         // 
         this.productNameCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
         this.productNameCol.DataPropertyName = "Name";
         this.productNameCol.HeaderText = "ProductName";
         this.productNameCol.Name = "productNameCol";
         this.productNameCol.ReadOnly = true;
         // 
         // quantityCol
         // 
         this.quantityCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         this.quantityCol.DataPropertyName = "Quantity";
         this.quantityCol.HeaderText = "Quantity";
         this.quantityCol.Name = "quantityCol";
         this.quantityCol.ReadOnly = true;
         this.quantityCol.Width = 79;
         // 
         // closeButton
         // 
         this.closeButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
         this.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
         this.closeButton.Location = new System.Drawing.Point(556, 280);
         this.closeButton.Name = "closeButton";
         this.closeButton.Size = new System.Drawing.Size(84, 35);
         this.closeButton.TabIndex = 5;
         this.closeButton.Text = "Close";
         this.closeButton.UseVisualStyleBackColor = true;
         // 
         // statusBar
         // 
         this.statusBar.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.progressBar,
            this.statusLabel});
         this.statusBar.Location = new System.Drawing.Point(0, 332);
         this.statusBar.Name = "statusBar";
         this.statusBar.Size = new System.Drawing.Size(676, 22);
         this.statusBar.TabIndex = 6;
         this.statusBar.Text = "statusStrip1";
         // 
         // progressBar
         // 
         this.progressBar.Name = "progressBar";
         this.progressBar.Size = new System.Drawing.Size(100, 16);
         this.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
         // 
         // statusLabel
         // 
         this.statusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
         this.statusLabel.Name = "statusLabel";
         this.statusLabel.Size = new System.Drawing.Size(279, 17);
         this.statusLabel.Text = "Loading product balances... Press <Esc> to cancel...";
         // 
         // ProductBalances
         // 
         this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.CancelButton = this.closeButton;
         this.ClientSize = new System.Drawing.Size(676, 354);
         this.Controls.Add(this.statusBar);
         this.Controls.Add(this.closeButton);
         this.Controls.Add(this.productBalancesGrid);
         this.Controls.Add(this.programNameText);
         this.Controls.Add(this.programNameLabel);
         this.Controls.Add(this.programCodeText);
         this.Controls.Add(this.programCodeLabel);
         this.Font = new System.Drawing.Font("Tahoma", 9F);
         this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
         this.MaximizeBox = false;
         this.MinimizeBox = false;
         this.MinimumSize = new System.Drawing.Size(640, 370);
         this.Name = "ProductBalances";
         this.ShowInTaskbar = false;
         this.Text = "Product Balances";
         this.Load += new System.EventHandler(this.ProductBalances_Load);
         this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ProductBalances_KeyPress);
         ((System.ComponentModel.ISupportInitialize)(this.productBalancesGrid)).EndInit();
         this.statusBar.ResumeLayout(false);
         this.statusBar.PerformLayout();
         this.ResumeLayout(false);
         this.PerformLayout();

      }

      #endregion

      private Label programCodeLabel;
      private TextBox programCodeText;
      private TextBox programNameText;
      private Label programNameLabel;
      private DataGridView productBalancesGrid;
      private Button closeButton;
      private StatusStrip statusBar;
      private ToolStripProgressBar progressBar;
      private ToolStripStatusLabel statusLabel;
      private DataGridViewTextBoxColumn productIdCol;
      private DataGridViewTextBoxColumn lookupCodeCol;
      private DataGridViewTextBoxColumn productNameCol;
      private DataGridViewTextBoxColumn quantityCol;
   }
}
