namespace LorlaVel.POSConnector.RMS.Dialogs
{
    partial class ExcludeDiscountsForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ExcludeDiscountsForm));
            this.includeExcluded = new System.Windows.Forms.Button();
            this.selectNoneCurrent = new System.Windows.Forms.Button();
            this.selectAllCurrent = new System.Windows.Forms.Button();
            this.closeButton = new System.Windows.Forms.Button();
            this.excludeCurrent = new System.Windows.Forms.Button();
            this.currentCheckedList = new System.Windows.Forms.CheckedListBox();
            this.currentGroupBox = new System.Windows.Forms.GroupBox();
            this.excludeGroup = new System.Windows.Forms.GroupBox();
            this.excludedCheckedList = new System.Windows.Forms.CheckedListBox();
            this.selectAllExcluded = new System.Windows.Forms.Button();
            this.selectNoneExcluded = new System.Windows.Forms.Button();
            this.currentGroupBox.SuspendLayout();
            this.excludeGroup.SuspendLayout();
            this.SuspendLayout();
            // 
            // includeExcluded
            // 
            this.includeExcluded.Enabled = false;
            this.includeExcluded.Location = new System.Drawing.Point(285, 18);
            this.includeExcluded.Name = "includeExcluded";
            this.includeExcluded.Size = new System.Drawing.Size(89, 34);
            this.includeExcluded.TabIndex = 1;
            this.includeExcluded.Text = "Include";
            this.includeExcluded.UseVisualStyleBackColor = true;
            this.includeExcluded.Click += new System.EventHandler(this.IncludeExcluded_ClickAsync);
            // 
            // selectNoneCurrent
            // 
            this.selectNoneCurrent.Enabled = false;
            this.selectNoneCurrent.Location = new System.Drawing.Point(285, 98);
            this.selectNoneCurrent.Name = "selectNoneCurrent";
            this.selectNoneCurrent.Size = new System.Drawing.Size(89, 34);
            this.selectNoneCurrent.TabIndex = 3;
            this.selectNoneCurrent.Text = "Select None";
            this.selectNoneCurrent.UseVisualStyleBackColor = true;
            this.selectNoneCurrent.Click += new System.EventHandler(this.SelectNoneCurrent_Click);
            // 
            // selectAllCurrent
            // 
            this.selectAllCurrent.Location = new System.Drawing.Point(285, 58);
            this.selectAllCurrent.Name = "selectAllCurrent";
            this.selectAllCurrent.Size = new System.Drawing.Size(89, 34);
            this.selectAllCurrent.TabIndex = 2;
            this.selectAllCurrent.Text = "Select All";
            this.selectAllCurrent.UseVisualStyleBackColor = true;
            this.selectAllCurrent.Click += new System.EventHandler(this.SelectAllCurrent_Click);
            // 
            // closeButton
            // 
            this.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.closeButton.Location = new System.Drawing.Point(165, 346);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new System.Drawing.Size(89, 34);
            this.closeButton.TabIndex = 2;
            this.closeButton.Text = "Close";
            this.closeButton.UseVisualStyleBackColor = true;
            // 
            // excludeCurrent
            // 
            this.excludeCurrent.Enabled = false;
            this.excludeCurrent.Location = new System.Drawing.Point(285, 18);
            this.excludeCurrent.Name = "excludeCurrent";
            this.excludeCurrent.Size = new System.Drawing.Size(89, 34);
            this.excludeCurrent.TabIndex = 1;
            this.excludeCurrent.Text = "Exclude";
            this.excludeCurrent.UseVisualStyleBackColor = true;
            this.excludeCurrent.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // currentCheckedList
            // 
            this.currentCheckedList.CheckOnClick = true;
            this.currentCheckedList.FormattingEnabled = true;
            this.currentCheckedList.Location = new System.Drawing.Point(21, 18);
            this.currentCheckedList.Name = "currentCheckedList";
            this.currentCheckedList.Size = new System.Drawing.Size(258, 123);
            this.currentCheckedList.TabIndex = 0;
            this.currentCheckedList.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.CurrentCheckedList_ItemCheck);
            this.currentCheckedList.Format += new System.Windows.Forms.ListControlConvertEventHandler(this.DiscountsCheckedList_Format);
            this.currentCheckedList.Enter += new System.EventHandler(this.CurrentCheckedList_Enter);
            // 
            // currentGroupBox
            // 
            this.currentGroupBox.Controls.Add(this.currentCheckedList);
            this.currentGroupBox.Controls.Add(this.selectAllCurrent);
            this.currentGroupBox.Controls.Add(this.excludeCurrent);
            this.currentGroupBox.Controls.Add(this.selectNoneCurrent);
            this.currentGroupBox.Location = new System.Drawing.Point(14, 12);
            this.currentGroupBox.Name = "currentGroupBox";
            this.currentGroupBox.Size = new System.Drawing.Size(380, 161);
            this.currentGroupBox.TabIndex = 0;
            this.currentGroupBox.TabStop = false;
            this.currentGroupBox.Text = "Current Discounts";
            // 
            // excludeGroup
            // 
            this.excludeGroup.Controls.Add(this.excludedCheckedList);
            this.excludeGroup.Controls.Add(this.includeExcluded);
            this.excludeGroup.Controls.Add(this.selectAllExcluded);
            this.excludeGroup.Controls.Add(this.selectNoneExcluded);
            this.excludeGroup.Location = new System.Drawing.Point(14, 179);
            this.excludeGroup.Name = "excludeGroup";
            this.excludeGroup.Size = new System.Drawing.Size(380, 161);
            this.excludeGroup.TabIndex = 1;
            this.excludeGroup.TabStop = false;
            this.excludeGroup.Text = "Excluded Discounts";
            // 
            // excludedCheckedList
            // 
            this.excludedCheckedList.CheckOnClick = true;
            this.excludedCheckedList.FormattingEnabled = true;
            this.excludedCheckedList.Location = new System.Drawing.Point(21, 18);
            this.excludedCheckedList.Name = "excludedCheckedList";
            this.excludedCheckedList.Size = new System.Drawing.Size(258, 123);
            this.excludedCheckedList.TabIndex = 0;
            this.excludedCheckedList.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.ExcludedCheckedList_ItemCheck);
            this.excludedCheckedList.Format += new System.Windows.Forms.ListControlConvertEventHandler(this.ExcludedCheckedList_Format);
            this.excludedCheckedList.Enter += new System.EventHandler(this.excludedCheckedList_Enter);
            // 
            // selectAllExcluded
            // 
            this.selectAllExcluded.Location = new System.Drawing.Point(285, 58);
            this.selectAllExcluded.Name = "selectAllExcluded";
            this.selectAllExcluded.Size = new System.Drawing.Size(89, 34);
            this.selectAllExcluded.TabIndex = 2;
            this.selectAllExcluded.Text = "Select All";
            this.selectAllExcluded.UseVisualStyleBackColor = true;
            this.selectAllExcluded.Click += new System.EventHandler(this.SelectAllExcluded_Click);
            // 
            // selectNoneExcluded
            // 
            this.selectNoneExcluded.Enabled = false;
            this.selectNoneExcluded.Location = new System.Drawing.Point(285, 98);
            this.selectNoneExcluded.Name = "selectNoneExcluded";
            this.selectNoneExcluded.Size = new System.Drawing.Size(89, 34);
            this.selectNoneExcluded.TabIndex = 3;
            this.selectNoneExcluded.Text = "Select None";
            this.selectNoneExcluded.UseVisualStyleBackColor = true;
            this.selectNoneExcluded.Click += new System.EventHandler(this.SelectNoneExcluded_Click);
            // 
            // ExcludeDiscountsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.closeButton;
            this.ClientSize = new System.Drawing.Size(411, 396);
            this.ControlBox = false;
            this.Controls.Add(this.excludeGroup);
            this.Controls.Add(this.closeButton);
            this.Controls.Add(this.currentGroupBox);
            this.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "ExcludeDiscountsForm";
            this.Text = "Exclude Discounts";
            this.Load += new System.EventHandler(this.ExcludeDiscountsForm_Load);
            this.currentGroupBox.ResumeLayout(false);
            this.excludeGroup.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.Button includeExcluded;
        internal System.Windows.Forms.Button selectNoneCurrent;
        internal System.Windows.Forms.Button selectAllCurrent;
        internal System.Windows.Forms.Button closeButton;
        internal System.Windows.Forms.Button excludeCurrent;
        internal System.Windows.Forms.CheckedListBox currentCheckedList;
        private System.Windows.Forms.GroupBox currentGroupBox;
        private System.Windows.Forms.GroupBox excludeGroup;
        internal System.Windows.Forms.CheckedListBox excludedCheckedList;
        internal System.Windows.Forms.Button selectAllExcluded;
        internal System.Windows.Forms.Button selectNoneExcluded;
    }
}
