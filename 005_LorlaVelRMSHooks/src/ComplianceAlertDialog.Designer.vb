<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComplianceAlertDialog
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnLevel = New System.Windows.Forms.Button()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.ttComplianceError = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbFailures = New System.Windows.Forms.ListBox()
        Me.lblComplianceArea = New System.Windows.Forms.Label()
        Me.txtComplianceArea = New System.Windows.Forms.TextBox()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.txtKeyField = New System.Windows.Forms.TextBox()
        Me.lblErrorCode = New System.Windows.Forms.Label()
        Me.txtErrorCode = New System.Windows.Forms.TextBox()
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(434, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 40)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnLevel
        '
        Me.btnLevel.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.btnLevel.Location = New System.Drawing.Point(434, 150)
        Me.btnLevel.Name = "btnLevel"
        Me.btnLevel.Size = New System.Drawing.Size(102, 40)
        Me.btnLevel.TabIndex = 1
        Me.btnLevel.Text = "Compliance Settings..."
        Me.btnLevel.UseVisualStyleBackColor = True
        Me.btnLevel.Visible = False
        '
        'lblWarning
        '
        Me.lblWarning.AutoSize = True
        Me.lblWarning.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(12, 24)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(244, 23)
        Me.lblWarning.TabIndex = 2
        Me.lblWarning.Text = "Shipping Compliance failure"
        '
        'lbFailures
        '
        Me.lbFailures.FormattingEnabled = True
        Me.lbFailures.HorizontalScrollbar = True
        Me.lbFailures.ItemHeight = 16
        Me.lbFailures.Location = New System.Drawing.Point(16, 58)
        Me.lbFailures.Name = "lbFailures"
        Me.lbFailures.Size = New System.Drawing.Size(395, 132)
        Me.lbFailures.TabIndex = 3
        '
        'lblComplianceArea
        '
        Me.lblComplianceArea.AutoSize = True
        Me.lblComplianceArea.Location = New System.Drawing.Point(13, 210)
        Me.lblComplianceArea.Name = "lblComplianceArea"
        Me.lblComplianceArea.Size = New System.Drawing.Size(109, 16)
        Me.lblComplianceArea.TabIndex = 4
        Me.lblComplianceArea.Text = "Compliance area:"
        '
        'txtComplianceArea
        '
        Me.txtComplianceArea.Location = New System.Drawing.Point(143, 207)
        Me.txtComplianceArea.Name = "txtComplianceArea"
        Me.txtComplianceArea.ReadOnly = True
        Me.txtComplianceArea.Size = New System.Drawing.Size(268, 23)
        Me.txtComplianceArea.TabIndex = 5
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.Location = New System.Drawing.Point(13, 239)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(33, 16)
        Me.lblKey.TabIndex = 6
        Me.lblKey.Text = "Key:"
        '
        'txtKeyField
        '
        Me.txtKeyField.Location = New System.Drawing.Point(143, 236)
        Me.txtKeyField.Name = "txtKeyField"
        Me.txtKeyField.ReadOnly = True
        Me.txtKeyField.Size = New System.Drawing.Size(268, 23)
        Me.txtKeyField.TabIndex = 7
        '
        'lblErrorCode
        '
        Me.lblErrorCode.AutoSize = True
        Me.lblErrorCode.Location = New System.Drawing.Point(13, 268)
        Me.lblErrorCode.Name = "lblErrorCode"
        Me.lblErrorCode.Size = New System.Drawing.Size(42, 16)
        Me.lblErrorCode.TabIndex = 8
        Me.lblErrorCode.Text = "Code:"
        '
        'txtErrorCode
        '
        Me.txtErrorCode.Location = New System.Drawing.Point(143, 265)
        Me.txtErrorCode.Name = "txtErrorCode"
        Me.txtErrorCode.ReadOnly = True
        Me.txtErrorCode.Size = New System.Drawing.Size(268, 23)
        Me.txtErrorCode.TabIndex = 9
        '
        'btnDetails
        '
        Me.btnDetails.Enabled = False
        Me.btnDetails.Location = New System.Drawing.Point(434, 58)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(102, 40)
        Me.btnDetails.TabIndex = 10
        Me.btnDetails.Text = "Details..."
        Me.btnDetails.UseVisualStyleBackColor = True
        '
        'ComplianceAlertDialog
        '
        Me.AcceptButton = Me.btnDetails
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(548, 319)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDetails)
        Me.Controls.Add(Me.txtErrorCode)
        Me.Controls.Add(Me.lblErrorCode)
        Me.Controls.Add(Me.txtKeyField)
        Me.Controls.Add(Me.lblKey)
        Me.Controls.Add(Me.txtComplianceArea)
        Me.Controls.Add(Me.lblComplianceArea)
        Me.Controls.Add(Me.lbFailures)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.btnLevel)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ComplianceAlertDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Compliance Alert"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnLevel As System.Windows.Forms.Button
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents ttComplianceError As System.Windows.Forms.ToolTip
    Friend WithEvents lbFailures As System.Windows.Forms.ListBox
    Friend WithEvents lblComplianceArea As System.Windows.Forms.Label
    Friend WithEvents txtComplianceArea As System.Windows.Forms.TextBox
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents txtKeyField As System.Windows.Forms.TextBox
    Friend WithEvents lblErrorCode As System.Windows.Forms.Label
    Friend WithEvents txtErrorCode As System.Windows.Forms.TextBox
    Friend WithEvents btnDetails As System.Windows.Forms.Button
End Class
