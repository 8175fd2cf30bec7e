<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AgeVerification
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AgeVerification))
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblCurrentAddress = New System.Windows.Forms.Label()
        Me.txtCurrentAddress = New System.Windows.Forms.TextBox()
        Me.lblBirthDate = New System.Windows.Forms.Label()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.lblVerifiedBy = New System.Windows.Forms.Label()
        Me.txtVerifiedBy = New System.Windows.Forms.TextBox()
        Me.lblVerification = New System.Windows.Forms.Label()
        Me.cbVerification = New System.Windows.Forms.ComboBox()
        Me.btnComplianceLevel = New System.Windows.Forms.Button()
        Me.txtBirthDate = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAccept.Enabled = False
        Me.btnAccept.Location = New System.Drawing.Point(374, 12)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(102, 40)
        Me.btnAccept.TabIndex = 0
        Me.btnAccept.Text = "Verified"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(374, 58)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 40)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblCurrentAddress
        '
        Me.lblCurrentAddress.AutoSize = True
        Me.lblCurrentAddress.Location = New System.Drawing.Point(35, 70)
        Me.lblCurrentAddress.Name = "lblCurrentAddress"
        Me.lblCurrentAddress.Size = New System.Drawing.Size(68, 16)
        Me.lblCurrentAddress.TabIndex = 3
        Me.lblCurrentAddress.Text = "Customer:"
        '
        'txtCurrentAddress
        '
        Me.txtCurrentAddress.Location = New System.Drawing.Point(115, 67)
        Me.txtCurrentAddress.Multiline = True
        Me.txtCurrentAddress.Name = "txtCurrentAddress"
        Me.txtCurrentAddress.ReadOnly = True
        Me.txtCurrentAddress.Size = New System.Drawing.Size(241, 84)
        Me.txtCurrentAddress.TabIndex = 4
        '
        'lblBirthDate
        '
        Me.lblBirthDate.AutoSize = True
        Me.lblBirthDate.Location = New System.Drawing.Point(35, 163)
        Me.lblBirthDate.Name = "lblBirthDate"
        Me.lblBirthDate.Size = New System.Drawing.Size(69, 16)
        Me.lblBirthDate.TabIndex = 4
        Me.lblBirthDate.Text = "Birth Date:"
        '
        'lblWarning
        '
        Me.lblWarning.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(26, 16)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(204, 28)
        Me.lblWarning.TabIndex = 7
        Me.lblWarning.Text = "Age Verification Required"
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVerifiedBy
        '
        Me.lblVerifiedBy.AutoSize = True
        Me.lblVerifiedBy.Location = New System.Drawing.Point(35, 192)
        Me.lblVerifiedBy.Name = "lblVerifiedBy"
        Me.lblVerifiedBy.Size = New System.Drawing.Size(74, 16)
        Me.lblVerifiedBy.TabIndex = 8
        Me.lblVerifiedBy.Text = "Verified By:"
        '
        'txtVerifiedBy
        '
        Me.txtVerifiedBy.Location = New System.Drawing.Point(115, 189)
        Me.txtVerifiedBy.Name = "txtVerifiedBy"
        Me.txtVerifiedBy.ReadOnly = True
        Me.txtVerifiedBy.Size = New System.Drawing.Size(241, 23)
        Me.txtVerifiedBy.TabIndex = 9
        '
        'lblVerification
        '
        Me.lblVerification.AutoSize = True
        Me.lblVerification.Location = New System.Drawing.Point(35, 224)
        Me.lblVerification.Name = "lblVerification"
        Me.lblVerification.Size = New System.Drawing.Size(77, 16)
        Me.lblVerification.TabIndex = 10
        Me.lblVerification.Text = "Verification:"
        '
        'cbVerification
        '
        Me.cbVerification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVerification.FormattingEnabled = True
        Me.cbVerification.Location = New System.Drawing.Point(115, 218)
        Me.cbVerification.Name = "cbVerification"
        Me.cbVerification.Size = New System.Drawing.Size(241, 24)
        Me.cbVerification.TabIndex = 11
        '
        'btnComplianceLevel
        '
        Me.btnComplianceLevel.Location = New System.Drawing.Point(374, 104)
        Me.btnComplianceLevel.Name = "btnComplianceLevel"
        Me.btnComplianceLevel.Size = New System.Drawing.Size(102, 40)
        Me.btnComplianceLevel.TabIndex = 12
        Me.btnComplianceLevel.Text = "Compliance Settings..."
        Me.btnComplianceLevel.UseVisualStyleBackColor = True
        '
        'txtBirthDate
        '
        Me.txtBirthDate.Location = New System.Drawing.Point(115, 160)
        Me.txtBirthDate.Name = "txtBirthDate"
        Me.txtBirthDate.ReadOnly = True
        Me.txtBirthDate.Size = New System.Drawing.Size(241, 23)
        Me.txtBirthDate.TabIndex = 13
        '
        'AgeVerification
        '
        Me.AcceptButton = Me.btnAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(485, 267)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtBirthDate)
        Me.Controls.Add(Me.btnComplianceLevel)
        Me.Controls.Add(Me.cbVerification)
        Me.Controls.Add(Me.lblVerification)
        Me.Controls.Add(Me.txtVerifiedBy)
        Me.Controls.Add(Me.lblVerifiedBy)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.lblBirthDate)
        Me.Controls.Add(Me.txtCurrentAddress)
        Me.Controls.Add(Me.lblCurrentAddress)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAccept)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AgeVerification"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Age Verification"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblCurrentAddress As System.Windows.Forms.Label
    Friend WithEvents txtCurrentAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblBirthDate As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents lblVerifiedBy As System.Windows.Forms.Label
    Friend WithEvents txtVerifiedBy As System.Windows.Forms.TextBox
    Friend WithEvents lblVerification As System.Windows.Forms.Label
    Friend WithEvents cbVerification As System.Windows.Forms.ComboBox
    Friend WithEvents btnComplianceLevel As System.Windows.Forms.Button
    Friend WithEvents txtBirthDate As System.Windows.Forms.TextBox
End Class
