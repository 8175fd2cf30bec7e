<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComplianceDetails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ComplianceDetails))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lbIssues = New System.Windows.Forms.ListBox()
        Me.lblIssues = New System.Windows.Forms.Label()
        Me.txtRule = New System.Windows.Forms.TextBox()
        Me.lblRule = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(409, 336)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(87, 28)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lbIssues
        '
        Me.lbIssues.FormattingEnabled = True
        Me.lbIssues.HorizontalScrollbar = True
        Me.lbIssues.ItemHeight = 16
        Me.lbIssues.Location = New System.Drawing.Point(12, 31)
        Me.lbIssues.Name = "lbIssues"
        Me.lbIssues.Size = New System.Drawing.Size(481, 164)
        Me.lbIssues.TabIndex = 1
        '
        'lblIssues
        '
        Me.lblIssues.AutoSize = True
        Me.lblIssues.Location = New System.Drawing.Point(12, 9)
        Me.lblIssues.Name = "lblIssues"
        Me.lblIssues.Size = New System.Drawing.Size(114, 16)
        Me.lblIssues.TabIndex = 2
        Me.lblIssues.Text = "Compliance Issues"
        '
        'txtRule
        '
        Me.txtRule.Location = New System.Drawing.Point(12, 240)
        Me.txtRule.Multiline = True
        Me.txtRule.Name = "txtRule"
        Me.txtRule.ReadOnly = True
        Me.txtRule.Size = New System.Drawing.Size(481, 89)
        Me.txtRule.TabIndex = 3
        '
        'lblRule
        '
        Me.lblRule.AutoSize = True
        Me.lblRule.Location = New System.Drawing.Point(12, 221)
        Me.lblRule.Name = "lblRule"
        Me.lblRule.Size = New System.Drawing.Size(33, 16)
        Me.lblRule.TabIndex = 4
        Me.lblRule.Text = "Rule"
        '
        'ComplianceDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(508, 380)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblRule)
        Me.Controls.Add(Me.txtRule)
        Me.Controls.Add(Me.lblIssues)
        Me.Controls.Add(Me.lbIssues)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "ComplianceDetails"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Compliance Issue Details"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lbIssues As System.Windows.Forms.ListBox
    Friend WithEvents lblIssues As System.Windows.Forms.Label
    Friend WithEvents txtRule As System.Windows.Forms.TextBox
    Friend WithEvents lblRule As System.Windows.Forms.Label
End Class
