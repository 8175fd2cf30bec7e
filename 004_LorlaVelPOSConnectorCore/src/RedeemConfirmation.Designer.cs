namespace LorlaVel.POSConnector.Core
{
    partial class RedeemConfirmation
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        internal System.Windows.Forms.StatusStrip sbFooter;
        internal System.Windows.Forms.ToolStripProgressBar progbarStatus;
        internal System.Windows.Forms.ToolStripStatusLabel lblStatus;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RedeemConfirmation));
            this.sbFooter = new System.Windows.Forms.StatusStrip();
            this.progbarStatus = new System.Windows.Forms.ToolStripProgressBar();
            this.lblStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.redemptionCodeLabel = new System.Windows.Forms.Label();
            this.redemptionCodeTextBox = new System.Windows.Forms.TextBox();
            this.msgTextBox = new System.Windows.Forms.TextBox();
            this.redeemAndCloseButton = new System.Windows.Forms.Button();
            this.redeemButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.sbFooter.SuspendLayout();
            this.SuspendLayout();
            // 
            // sbFooter
            // 
            this.sbFooter.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.progbarStatus,
            this.lblStatus});
            this.sbFooter.Location = new System.Drawing.Point(0, 211);
            this.sbFooter.Name = "sbFooter";
            this.sbFooter.Padding = new System.Windows.Forms.Padding(1, 0, 16, 0);
            this.sbFooter.Size = new System.Drawing.Size(371, 22);
            this.sbFooter.TabIndex = 22;
            this.sbFooter.Text = "StatusStrip1";
            // 
            // progbarStatus
            // 
            this.progbarStatus.Name = "progbarStatus";
            this.progbarStatus.Size = new System.Drawing.Size(117, 18);
            this.progbarStatus.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.progbarStatus.Visible = false;
            // 
            // lblStatus
            // 
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(0, 17);
            this.lblStatus.Visible = false;
            // 
            // redemptionCodeLabel
            // 
            this.redemptionCodeLabel.AutoSize = true;
            this.redemptionCodeLabel.Location = new System.Drawing.Point(37, 31);
            this.redemptionCodeLabel.Name = "redemptionCodeLabel";
            this.redemptionCodeLabel.Size = new System.Drawing.Size(105, 14);
            this.redemptionCodeLabel.TabIndex = 23;
            this.redemptionCodeLabel.Text = "Redemption Code";
            // 
            // redemptionCodeTextBox
            // 
            this.redemptionCodeTextBox.Location = new System.Drawing.Point(148, 28);
            this.redemptionCodeTextBox.Name = "redemptionCodeTextBox";
            this.redemptionCodeTextBox.ReadOnly = true;
            this.redemptionCodeTextBox.Size = new System.Drawing.Size(179, 22);
            this.redemptionCodeTextBox.TabIndex = 24;
            // 
            // msgTextBox
            // 
            this.msgTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.msgTextBox.Location = new System.Drawing.Point(40, 71);
            this.msgTextBox.Multiline = true;
            this.msgTextBox.Name = "msgTextBox";
            this.msgTextBox.ReadOnly = true;
            this.msgTextBox.Size = new System.Drawing.Size(287, 82);
            this.msgTextBox.TabIndex = 25;
            // 
            // redeemAndCloseButton
            // 
            this.redeemAndCloseButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.redeemAndCloseButton.Location = new System.Drawing.Point(40, 159);
            this.redeemAndCloseButton.Name = "redeemAndCloseButton";
            this.redeemAndCloseButton.Size = new System.Drawing.Size(117, 31);
            this.redeemAndCloseButton.TabIndex = 26;
            this.redeemAndCloseButton.Text = "Redeem and Close";
            this.redeemAndCloseButton.UseVisualStyleBackColor = true;
            this.redeemAndCloseButton.Click += new System.EventHandler(this.RedeemAndCloseButton_Click);
            // 
            // redeemButton
            // 
            this.redeemButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.redeemButton.Location = new System.Drawing.Point(163, 159);
            this.redeemButton.Name = "redeemButton";
            this.redeemButton.Size = new System.Drawing.Size(79, 31);
            this.redeemButton.TabIndex = 27;
            this.redeemButton.Text = "Redeem";
            this.redeemButton.UseVisualStyleBackColor = true;
            // 
            // cancelButton
            // 
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancelButton.Location = new System.Drawing.Point(248, 159);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(79, 31);
            this.cancelButton.TabIndex = 28;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            // 
            // RedeemConfirmation
            // 
            this.AcceptButton = this.redeemAndCloseButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.cancelButton;
            this.ClientSize = new System.Drawing.Size(371, 233);
            this.ControlBox = false;
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.redeemButton);
            this.Controls.Add(this.redeemAndCloseButton);
            this.Controls.Add(this.msgTextBox);
            this.Controls.Add(this.redemptionCodeTextBox);
            this.Controls.Add(this.redemptionCodeLabel);
            this.Controls.Add(this.sbFooter);
            this.Font = new System.Drawing.Font("Tahoma", 9F);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "RedeemConfirmation";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "lorlaVel - Confirm Redemption";
            this.Load += new System.EventHandler(this.RedeemConfirmation_Load);
            this.sbFooter.ResumeLayout(false);
            this.sbFooter.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.Label redemptionCodeLabel;
        private System.Windows.Forms.TextBox redemptionCodeTextBox;
        private System.Windows.Forms.TextBox msgTextBox;
        private System.Windows.Forms.Button redeemAndCloseButton;
        private System.Windows.Forms.Button redeemButton;
        private System.Windows.Forms.Button cancelButton;
    }
}
