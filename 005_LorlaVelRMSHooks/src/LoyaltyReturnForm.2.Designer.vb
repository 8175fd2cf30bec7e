<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoyaltyReturnForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.AmountTextBox = New System.Windows.Forms.TextBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.loyaltyAmountRadioButton = New System.Windows.Forms.RadioButton()
        Me.loyaltyPointsRadioButton = New System.Windows.Forms.RadioButton()
        Me.LoyaltyPointsToAwardLabel = New System.Windows.Forms.Label()
        Me.loyaltyPointsLabel = New System.Windows.Forms.Label()
        Me.loyaltyDollarLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(188, 66)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(54, 24)
        Me.CancelButton.TabIndex = 8
        Me.CancelButton.Text = "Cancel"
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(128, 66)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(54, 24)
        Me.okButton.TabIndex = 7
        Me.okButton.Text = "OK"
        '
        'AmountTextBox
        '
        Me.AmountTextBox.Location = New System.Drawing.Point(36, 39)
        Me.AmountTextBox.Name = "AmountTextBox"
        Me.AmountTextBox.Size = New System.Drawing.Size(158, 20)
        Me.AmountTextBox.TabIndex = 4
        '
        'groupBox1
        '
        Me.groupBox1.Location = New System.Drawing.Point(-4, -13)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(234, 11)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        '
        'loyaltyAmountRadioButton
        '
        Me.loyaltyAmountRadioButton.Checked = True
        Me.loyaltyAmountRadioButton.Location = New System.Drawing.Point(8, 12)
        Me.loyaltyAmountRadioButton.Name = "loyaltyAmountRadioButton"
        Me.loyaltyAmountRadioButton.Size = New System.Drawing.Size(71, 17)
        Me.loyaltyAmountRadioButton.TabIndex = 1
        Me.loyaltyAmountRadioButton.TabStop = True
        Me.loyaltyAmountRadioButton.Text = "Dollars"
        '
        'loyaltyPointsRadioButton
        '
        Me.loyaltyPointsRadioButton.Location = New System.Drawing.Point(85, 12)
        Me.loyaltyPointsRadioButton.Name = "loyaltyPointsRadioButton"
        Me.loyaltyPointsRadioButton.Size = New System.Drawing.Size(71, 17)
        Me.loyaltyPointsRadioButton.TabIndex = 2
        Me.loyaltyPointsRadioButton.Text = "Points"
        '
        'LoyaltyPointsToAwardLabel
        '
        Me.LoyaltyPointsToAwardLabel.Location = New System.Drawing.Point(8, 36)
        Me.LoyaltyPointsToAwardLabel.Name = "LoyaltyPointsToAwardLabel"
        Me.LoyaltyPointsToAwardLabel.Size = New System.Drawing.Size(188, 24)
        Me.LoyaltyPointsToAwardLabel.TabIndex = 3
        Me.LoyaltyPointsToAwardLabel.Text = "Loyalty Points to Return "
        '
        'loyaltyPointsLabel
        '
        Me.loyaltyPointsLabel.Location = New System.Drawing.Point(6, 14)
        Me.loyaltyPointsLabel.Name = "loyaltyPointsLabel"
        Me.loyaltyPointsLabel.Size = New System.Drawing.Size(101, 16)
        Me.loyaltyPointsLabel.TabIndex = 8
        Me.loyaltyPointsLabel.Text = "Loyalty &Points"
        '
        'loyaltyDollarLabel
        '
        Me.loyaltyDollarLabel.Location = New System.Drawing.Point(6, 14)
        Me.loyaltyDollarLabel.Name = "loyaltyDollarLabel"
        Me.loyaltyDollarLabel.Size = New System.Drawing.Size(101, 16)
        Me.loyaltyDollarLabel.TabIndex = 9
        Me.loyaltyDollarLabel.Text = "Loyalty &Dollars"
        '
        'LoyaltyReturnForm
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(250, 97)
        Me.Controls.Add(Me.LoyaltyPointsToAwardLabel)
        Me.Controls.Add(Me.loyaltyPointsRadioButton)
        Me.Controls.Add(Me.loyaltyAmountRadioButton)
        Me.Controls.Add(Me.AmountTextBox)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Name = "LoyaltyReturnForm"
        Me.Text = "Loyalty Return"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents CancelButton As Button
    Private WithEvents okButton As Button
    Private WithEvents AmountTextBox As TextBox
    Private WithEvents groupBox1 As GroupBox
    Private WithEvents loyaltyAmountRadioButton As RadioButton
    Private WithEvents loyaltyPointsRadioButton As RadioButton
    Private WithEvents LoyaltyPointsToAwardLabel As Label
End Class
