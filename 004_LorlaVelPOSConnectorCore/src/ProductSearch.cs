/*
 * A fixed-size dialog collects a product lookup code, keeping its OK button disabled until the
 * text box holds something other than whitespace. A caller reads the trimmed code through
 * LookupCode after OK closes it.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
  public class ProductSearch : Form
  {
    private IContainer components;
    private Label lookupCodeLabel;
    private TextBox lookupCodeTextBox;
    private Button okButton;
    private Button cancelButton;

    public ProductSearch()
    {
      InitializeComponent();
    }

    public string LookupCode
    {
      // The value is trimmed, so "  A12 " returns "A12", the same check that enables OK.
      get { return lookupCodeTextBox.Text.Trim(); }
    }

    private void LookupCodeTextBox_TextChanged(object sender, EventArgs e)
    {
      // Runs on every edit, so OK turns back off when the box is cleared or left with spaces only.
      okButton.Enabled = lookupCodeTextBox.Text.Trim().Length > 0;
    }

    /// <summary>
    ///   Clean up any resources being used.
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
    ///     Required method for Designer support - do not modify
    ///     the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      lookupCodeLabel = new System.Windows.Forms.Label();
      lookupCodeTextBox = new System.Windows.Forms.TextBox();
      okButton = new System.Windows.Forms.Button();
      cancelButton = new System.Windows.Forms.Button();
      this.SuspendLayout();
      // 
      // lookupCodeLabel
      // 
      lookupCodeLabel.AutoSize = true;
      lookupCodeLabel.Location = new System.Drawing.Point(27, 34);
      lookupCodeLabel.Name = "lookupCodeLabel";
      lookupCodeLabel.Size = new System.Drawing.Size(86, 16);
      lookupCodeLabel.TabIndex = 0;
      lookupCodeLabel.Text = "Lookup Code:";
      // 
      // lookupCodeTextBox
      // 
      lookupCodeTextBox.Location = new System.Drawing.Point(119, 31);
      lookupCodeTextBox.Name = "lookupCodeTextBox";
      lookupCodeTextBox.Size = new System.Drawing.Size(221, 23);
      lookupCodeTextBox.TabIndex = 1;
      lookupCodeTextBox.TextChanged += new System.EventHandler(this.LookupCodeTextBox_TextChanged);
      // 
      // okButton
      // 
      okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
      okButton.Enabled = false;
      okButton.Location = new System.Drawing.Point(172, 75);
      okButton.Name = "okButton";
      okButton.Size = new System.Drawing.Size(81, 35);
      okButton.TabIndex = 2;
      okButton.Text = "OK";
      okButton.UseVisualStyleBackColor = true;
      // 
      // cancelButton
      // 
      cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      cancelButton.Location = new System.Drawing.Point(259, 75);
      cancelButton.Name = "cancelButton";
      cancelButton.Size = new System.Drawing.Size(81, 35);
      cancelButton.TabIndex = 3;
      cancelButton.Text = "Cancel";
      cancelButton.UseVisualStyleBackColor = true;
      // 
      // ProductSearch
      // 
      this.AcceptButton = okButton;
      this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = cancelButton;
      this.ClientSize = new System.Drawing.Size(354, 131);
      this.ControlBox = false;
      this.Controls.Add(cancelButton);
      this.Controls.Add(okButton);
      this.Controls.Add(lookupCodeTextBox);
      this.Controls.Add(lookupCodeLabel);
      this.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
      this.Name = "ProductSearch";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "Find Product";
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion
  }
}
