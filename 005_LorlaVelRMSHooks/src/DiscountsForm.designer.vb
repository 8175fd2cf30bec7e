<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiscountsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbDiscount = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tbAppliedCoupons = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tbLoyalty = New System.Windows.Forms.TextBox()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnApplyCoupon = New System.Windows.Forms.Button()
        Me.btnExclude = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.tbPricing = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbDiscount
        '
        Me.tbDiscount.AcceptsReturn = True
        Me.tbDiscount.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbDiscount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbDiscount.Location = New System.Drawing.Point(15, 21)
        Me.tbDiscount.Multiline = True
        Me.tbDiscount.Name = "tbDiscount"
        Me.tbDiscount.ReadOnly = True
        Me.tbDiscount.Size = New System.Drawing.Size(447, 97)
        Me.tbDiscount.TabIndex = 4
        Me.tbDiscount.TabStop = False
        Me.tbDiscount.Text = "No discounts available"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(503, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(97, 30)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(503, 48)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(97, 30)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.tbDiscount)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 138)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(477, 124)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Discounts"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.tbAppliedCoupons)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 390)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(477, 124)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Applied Coupons"
        '
        'tbAppliedCoupons
        '
        Me.tbAppliedCoupons.AcceptsReturn = True
        Me.tbAppliedCoupons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbAppliedCoupons.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbAppliedCoupons.Location = New System.Drawing.Point(14, 21)
        Me.tbAppliedCoupons.Multiline = True
        Me.tbAppliedCoupons.Name = "tbAppliedCoupons"
        Me.tbAppliedCoupons.ReadOnly = True
        Me.tbAppliedCoupons.Size = New System.Drawing.Size(446, 97)
        Me.tbAppliedCoupons.TabIndex = 7
        Me.tbAppliedCoupons.TabStop = False
        Me.tbAppliedCoupons.Text = "No coupons have been applied"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.tbLoyalty)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 264)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(477, 124)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Loyalty Accrual"
        '
        'tbLoyalty
        '
        Me.tbLoyalty.AcceptsReturn = True
        Me.tbLoyalty.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbLoyalty.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbLoyalty.Location = New System.Drawing.Point(14, 21)
        Me.tbLoyalty.Multiline = True
        Me.tbLoyalty.Name = "tbLoyalty"
        Me.tbLoyalty.ReadOnly = True
        Me.tbLoyalty.Size = New System.Drawing.Size(447, 97)
        Me.tbLoyalty.TabIndex = 4
        Me.tbLoyalty.TabStop = False
        Me.tbLoyalty.Text = "No loyalty accrual awards available"
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.Location = New System.Drawing.Point(503, 84)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(97, 30)
        Me.btnPreview.TabIndex = 9
        Me.btnPreview.Text = "&Preview..."
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnApplyCoupon
        '
        Me.btnApplyCoupon.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApplyCoupon.Location = New System.Drawing.Point(503, 122)
        Me.btnApplyCoupon.Name = "btnApplyCoupon"
        Me.btnApplyCoupon.Size = New System.Drawing.Size(97, 31)
        Me.btnApplyCoupon.TabIndex = 3
        Me.btnApplyCoupon.Text = "Co&upons..."
        Me.btnApplyCoupon.UseVisualStyleBackColor = True
        '
        'btnExclude
        '
        Me.btnExclude.Location = New System.Drawing.Point(503, 159)
        Me.btnExclude.Name = "btnExclude"
        Me.btnExclude.Size = New System.Drawing.Size(97, 30)
        Me.btnExclude.TabIndex = 10
        Me.btnExclude.Text = "E&xclude..."
        Me.btnExclude.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.tbPricing)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(477, 124)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Pricing"
        '
        'tbPricing
        '
        Me.tbPricing.AcceptsReturn = True
        Me.tbPricing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbPricing.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbPricing.Location = New System.Drawing.Point(14, 21)
        Me.tbPricing.Multiline = True
        Me.tbPricing.Name = "tbPricing"
        Me.tbPricing.ReadOnly = True
        Me.tbPricing.Size = New System.Drawing.Size(447, 97)
        Me.tbPricing.TabIndex = 4
        Me.tbPricing.TabStop = False
        Me.tbPricing.Text = "No sale prices are available."
        '
        'DiscountsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(612, 522)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnExclude)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnApplyCoupon)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DiscountsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "lorlaVel Loyalty Discounts"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbDiscount As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tbLoyalty As System.Windows.Forms.TextBox
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents tbAppliedCoupons As System.Windows.Forms.TextBox
    Friend WithEvents btnApplyCoupon As System.Windows.Forms.Button
    Friend WithEvents btnExclude As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents tbPricing As TextBox
End Class
