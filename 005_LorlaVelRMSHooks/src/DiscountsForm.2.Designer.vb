Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DiscountsForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbAppliedCoupons = New System.Windows.Forms.TextBox()
        Me.tbDiscount = New System.Windows.Forms.TextBox()
        Me.tbLoyalty = New System.Windows.Forms.TextBox()
        Me.tbPricing = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(104, 265)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 31)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbAppliedCoupons)
        Me.GroupBox1.Controls.Add(Me.tbDiscount)
        Me.GroupBox1.Controls.Add(Me.tbLoyalty)
        Me.GroupBox1.Controls.Add(Me.tbPricing)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(273, 242)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Any Applicable Information"
        '
        'tbAppliedCoupons
        '
        Me.tbAppliedCoupons.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbAppliedCoupons.Location = New System.Drawing.Point(3, 180)
        Me.tbAppliedCoupons.Multiline = True
        Me.tbAppliedCoupons.Name = "tbAppliedCoupons"
        Me.tbAppliedCoupons.ReadOnly = True
        Me.tbAppliedCoupons.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbAppliedCoupons.Size = New System.Drawing.Size(267, 56)
        Me.tbAppliedCoupons.TabIndex = 4
        '
        'tbDiscount
        '
        Me.tbDiscount.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbDiscount.Location = New System.Drawing.Point(3, 116)
        Me.tbDiscount.Multiline = True
        Me.tbDiscount.Name = "tbDiscount"
        Me.tbDiscount.ReadOnly = True
        Me.tbDiscount.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbDiscount.Size = New System.Drawing.Size(267, 64)
        Me.tbDiscount.TabIndex = 3
        '
        'tbLoyalty
        '
        Me.tbLoyalty.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbLoyalty.Location = New System.Drawing.Point(3, 56)
        Me.tbLoyalty.Multiline = True
        Me.tbLoyalty.Name = "tbLoyalty"
        Me.tbLoyalty.ReadOnly = True
        Me.tbLoyalty.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbLoyalty.Size = New System.Drawing.Size(267, 60)
        Me.tbLoyalty.TabIndex = 2
        '
        'tbPricing
        '
        Me.tbPricing.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbPricing.Location = New System.Drawing.Point(3, 16)
        Me.tbPricing.Multiline = True
        Me.tbPricing.Name = "tbPricing"
        Me.tbPricing.ReadOnly = True
        Me.tbPricing.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbPricing.Size = New System.Drawing.Size(267, 40)
        Me.tbPricing.TabIndex = 1
        '
        'DiscountsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(294, 305)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DiscountsForm"
        Me.Text = "Applicable Discounts"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

	End Sub
End Class
