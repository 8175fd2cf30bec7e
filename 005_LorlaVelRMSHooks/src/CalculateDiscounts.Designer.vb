<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalculateDiscounts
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
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblProgress1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pgDiscount = New System.Windows.Forms.ProgressBar()
        Me.Line3D1 = New LorlaVel.Controls.Line3D()
        Me.delayDisplayTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(104, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please Wait..."
        '
        'lblProgress1
        '
        Me.lblProgress1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress1.Location = New System.Drawing.Point(23, 59)
        Me.lblProgress1.Name = "lblProgress1"
        Me.lblProgress1.Size = New System.Drawing.Size(297, 20)
        Me.lblProgress1.TabIndex = 1
        Me.lblProgress1.Text = "Checking for loyalty discounts..."
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(111, 135)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(107, 38)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pgDiscount
        '
        Me.pgDiscount.Location = New System.Drawing.Point(27, 101)
        Me.pgDiscount.MarqueeAnimationSpeed = 250
        Me.pgDiscount.Name = "pgDiscount"
        Me.pgDiscount.Size = New System.Drawing.Size(273, 25)
        Me.pgDiscount.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pgDiscount.TabIndex = 3
        '
        'Line3D1
        '
        Me.Line3D1.Location = New System.Drawing.Point(15, 43)
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.Size = New System.Drawing.Size(301, 11)
        Me.Line3D1.TabIndex = 6
        Me.Line3D1.Text = "Line3D1"
        '
        'CalculateDiscounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(330, 185)
        Me.Controls.Add(Me.pgDiscount)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblProgress1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Line3D1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalculateDiscounts"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "lorlaVel Discounts"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblProgress1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pgDiscount As System.Windows.Forms.ProgressBar
    Friend WithEvents Line3D1 As LorlaVel.Controls.Line3D
    Friend WithEvents delayDisplayTimer As System.Windows.Forms.Timer
End Class
