<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShipForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShipForm))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.shipRateWorker = New System.ComponentModel.BackgroundWorker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tabOrder = New System.Windows.Forms.TabControl()
        Me.pageOptions = New System.Windows.Forms.TabPage()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.txtInstructions = New System.Windows.Forms.TextBox()
        Me.txtGiftComment = New System.Windows.Forms.TextBox()
        Me.lblGiftComment = New System.Windows.Forms.Label()
        Me.cbFulfillmentLocation = New System.Windows.Forms.ComboBox()
        Me.lblFulfillmentLocation = New System.Windows.Forms.Label()
        Me.cbChannel = New System.Windows.Forms.ComboBox()
        Me.cbIsGift = New System.Windows.Forms.CheckBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.dtShipDate = New System.Windows.Forms.DateTimePicker()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.lblShipDate = New System.Windows.Forms.Label()
        Me.pageCodes = New System.Windows.Forms.TabPage()
        Me.lblShipWait = New System.Windows.Forms.Label()
        Me.lbShipService = New LorlaVel.RMSHooks.ShipServiceListBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbShipLocations = New System.Windows.Forms.ComboBox()
        Me.destinationGroupBox = New System.Windows.Forms.GroupBox()
        Me.btnAddAddress = New System.Windows.Forms.Button()
        Me.btnMakePrimary = New System.Windows.Forms.Button()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.btnEditAddress = New System.Windows.Forms.Button()
        Me.orderTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.orderTypeLabel = New System.Windows.Forms.Label()
        Me.pickupRadioButton = New System.Windows.Forms.RadioButton()
        Me.shipmentRadioButton = New System.Windows.Forms.RadioButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.progressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.statusBar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Line3D1 = New LorlaVel.Controls.Line3D()
        Me.Panel1.SuspendLayout()
        Me.tabOrder.SuspendLayout()
        Me.pageOptions.SuspendLayout()
        Me.destinationGroupBox.SuspendLayout()
        Me.orderTypeGroupBox.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(481, 533)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 31)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(573, 533)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(86, 31)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'shipRateWorker
        '
        Me.shipRateWorker.WorkerSupportsCancellation = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.tabOrder)
        Me.Panel1.Controls.Add(Me.lblShipWait)
        Me.Panel1.Controls.Add(Me.lbShipService)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.cbShipLocations)
        Me.Panel1.Controls.Add(Me.destinationGroupBox)
        Me.Panel1.Location = New System.Drawing.Point(0, -5)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(668, 523)
        Me.Panel1.TabIndex = 0
        '
        'tabOrder
        '
        Me.tabOrder.Controls.Add(Me.pageOptions)
        Me.tabOrder.Controls.Add(Me.pageCodes)
        Me.tabOrder.Location = New System.Drawing.Point(15, 284)
        Me.tabOrder.Name = "tabOrder"
        Me.tabOrder.SelectedIndex = 0
        Me.tabOrder.Size = New System.Drawing.Size(383, 236)
        Me.tabOrder.TabIndex = 3
        '
        'pageOptions
        '
        Me.pageOptions.Controls.Add(Me.lblInstructions)
        Me.pageOptions.Controls.Add(Me.txtInstructions)
        Me.pageOptions.Controls.Add(Me.txtGiftComment)
        Me.pageOptions.Controls.Add(Me.lblGiftComment)
        Me.pageOptions.Controls.Add(Me.cbFulfillmentLocation)
        Me.pageOptions.Controls.Add(Me.lblFulfillmentLocation)
        Me.pageOptions.Controls.Add(Me.cbChannel)
        Me.pageOptions.Controls.Add(Me.cbIsGift)
        Me.pageOptions.Controls.Add(Me.lblChannel)
        Me.pageOptions.Controls.Add(Me.lblComment)
        Me.pageOptions.Controls.Add(Me.dtShipDate)
        Me.pageOptions.Controls.Add(Me.txtComment)
        Me.pageOptions.Controls.Add(Me.lblShipDate)
        Me.pageOptions.Location = New System.Drawing.Point(4, 23)
        Me.pageOptions.Name = "pageOptions"
        Me.pageOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.pageOptions.Size = New System.Drawing.Size(375, 209)
        Me.pageOptions.TabIndex = 0
        Me.pageOptions.Text = "Order Options"
        Me.pageOptions.UseVisualStyleBackColor = True
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Location = New System.Drawing.Point(14, 123)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(71, 14)
        Me.lblInstructions.TabIndex = 8
        Me.lblInstructions.Text = "Instructions"
        '
        'txtInstructions
        '
        Me.txtInstructions.Location = New System.Drawing.Point(131, 122)
        Me.txtInstructions.MaxLength = 500
        Me.txtInstructions.Name = "txtInstructions"
        Me.txtInstructions.Size = New System.Drawing.Size(238, 22)
        Me.txtInstructions.TabIndex = 9
        '
        'txtGiftComment
        '
        Me.txtGiftComment.Enabled = False
        Me.txtGiftComment.Location = New System.Drawing.Point(131, 174)
        Me.txtGiftComment.MaxLength = 1000
        Me.txtGiftComment.Name = "txtGiftComment"
        Me.txtGiftComment.Size = New System.Drawing.Size(238, 22)
        Me.txtGiftComment.TabIndex = 12
        '
        'lblGiftComment
        '
        Me.lblGiftComment.AutoSize = True
        Me.lblGiftComment.Enabled = False
        Me.lblGiftComment.Location = New System.Drawing.Point(32, 177)
        Me.lblGiftComment.Name = "lblGiftComment"
        Me.lblGiftComment.Size = New System.Drawing.Size(83, 14)
        Me.lblGiftComment.TabIndex = 11
        Me.lblGiftComment.Text = "Gift Comment"
        '
        'cbFulfillmentLocation
        '
        Me.cbFulfillmentLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFulfillmentLocation.FormattingEnabled = True
        Me.cbFulfillmentLocation.Location = New System.Drawing.Point(131, 94)
        Me.cbFulfillmentLocation.Name = "cbFulfillmentLocation"
        Me.cbFulfillmentLocation.Size = New System.Drawing.Size(238, 22)
        Me.cbFulfillmentLocation.TabIndex = 7
        '
        'lblFulfillmentLocation
        '
        Me.lblFulfillmentLocation.AutoSize = True
        Me.lblFulfillmentLocation.Location = New System.Drawing.Point(14, 97)
        Me.lblFulfillmentLocation.Name = "lblFulfillmentLocation"
        Me.lblFulfillmentLocation.Size = New System.Drawing.Size(111, 14)
        Me.lblFulfillmentLocation.TabIndex = 6
        Me.lblFulfillmentLocation.Text = "Fulfillment Location"
        '
        'cbChannel
        '
        Me.cbChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbChannel.FormattingEnabled = True
        Me.cbChannel.Location = New System.Drawing.Point(131, 66)
        Me.cbChannel.Name = "cbChannel"
        Me.cbChannel.Size = New System.Drawing.Size(238, 22)
        Me.cbChannel.TabIndex = 5
        '
        'cbIsGift
        '
        Me.cbIsGift.AutoSize = True
        Me.cbIsGift.Location = New System.Drawing.Point(17, 150)
        Me.cbIsGift.Name = "cbIsGift"
        Me.cbIsGift.Size = New System.Drawing.Size(124, 18)
        Me.cbIsGift.TabIndex = 10
        Me.cbIsGift.Text = "This order is a gift"
        Me.cbIsGift.UseVisualStyleBackColor = True
        '
        'lblChannel
        '
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Location = New System.Drawing.Point(14, 69)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(81, 14)
        Me.lblChannel.TabIndex = 4
        Me.lblChannel.Text = "Sales Channel"
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.Location = New System.Drawing.Point(14, 41)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(60, 14)
        Me.lblComment.TabIndex = 2
        Me.lblComment.Text = "Comment"
        '
        'dtShipDate
        '
        Me.dtShipDate.Location = New System.Drawing.Point(131, 10)
        Me.dtShipDate.Name = "dtShipDate"
        Me.dtShipDate.Size = New System.Drawing.Size(238, 22)
        Me.dtShipDate.TabIndex = 1
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(131, 38)
        Me.txtComment.MaxLength = 4000
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(238, 22)
        Me.txtComment.TabIndex = 3
        '
        'lblShipDate
        '
        Me.lblShipDate.AutoSize = True
        Me.lblShipDate.Location = New System.Drawing.Point(14, 13)
        Me.lblShipDate.Name = "lblShipDate"
        Me.lblShipDate.Size = New System.Drawing.Size(85, 14)
        Me.lblShipDate.TabIndex = 0
        Me.lblShipDate.Text = "Est. Ship Date"
        '
        'pageCodes
        '
        Me.pageCodes.Location = New System.Drawing.Point(4, 23)
        Me.pageCodes.Name = "pageCodes"
        Me.pageCodes.Padding = New System.Windows.Forms.Padding(3)
        Me.pageCodes.Size = New System.Drawing.Size(375, 209)
        Me.pageCodes.TabIndex = 1
        Me.pageCodes.Text = "Order Codes"
        Me.pageCodes.UseVisualStyleBackColor = True
        '
        'lblShipWait
        '
        Me.lblShipWait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblShipWait.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblShipWait.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShipWait.ForeColor = System.Drawing.Color.Gray
        Me.lblShipWait.Location = New System.Drawing.Point(429, 15)
        Me.lblShipWait.Name = "lblShipWait"
        Me.lblShipWait.Size = New System.Drawing.Size(223, 471)
        Me.lblShipWait.TabIndex = 5
        Me.lblShipWait.Text = "Please Wait..."
        Me.lblShipWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbShipService
        '
        Me.lbShipService.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbShipService.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbShipService.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbShipService.CausesValidation = False
        Me.lbShipService.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbShipService.IntegralHeight = False
        Me.lbShipService.ItemHeight = 40
        Me.lbShipService.Location = New System.Drawing.Point(413, 3)
        Me.lbShipService.Margin = New System.Windows.Forms.Padding(0)
        Me.lbShipService.Name = "lbShipService"
        Me.lbShipService.Size = New System.Drawing.Size(254, 520)
        Me.lbShipService.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(57, 14)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Location:"
        '
        'cbShipLocations
        '
        Me.cbShipLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbShipLocations.FormattingEnabled = True
        Me.cbShipLocations.Location = New System.Drawing.Point(77, 17)
        Me.cbShipLocations.Name = "cbShipLocations"
        Me.cbShipLocations.Size = New System.Drawing.Size(321, 22)
        Me.cbShipLocations.TabIndex = 1
        '
        'destinationGroupBox
        '
        Me.destinationGroupBox.Controls.Add(Me.btnAddAddress)
        Me.destinationGroupBox.Controls.Add(Me.btnMakePrimary)
        Me.destinationGroupBox.Controls.Add(Me.lblAddress)
        Me.destinationGroupBox.Controls.Add(Me.btnEditAddress)
        Me.destinationGroupBox.Location = New System.Drawing.Point(12, 45)
        Me.destinationGroupBox.Name = "destinationGroupBox"
        Me.destinationGroupBox.Size = New System.Drawing.Size(386, 233)
        Me.destinationGroupBox.TabIndex = 2
        Me.destinationGroupBox.TabStop = False
        Me.destinationGroupBox.Text = "Ship To:"
        '
        'btnAddAddress
        '
        Me.btnAddAddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddAddress.Location = New System.Drawing.Point(21, 196)
        Me.btnAddAddress.Name = "btnAddAddress"
        Me.btnAddAddress.Size = New System.Drawing.Size(86, 31)
        Me.btnAddAddress.TabIndex = 1
        Me.btnAddAddress.Text = "&Add..."
        Me.btnAddAddress.UseVisualStyleBackColor = True
        '
        'btnMakePrimary
        '
        Me.btnMakePrimary.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMakePrimary.Enabled = False
        Me.btnMakePrimary.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMakePrimary.Location = New System.Drawing.Point(206, 196)
        Me.btnMakePrimary.Name = "btnMakePrimary"
        Me.btnMakePrimary.Size = New System.Drawing.Size(86, 31)
        Me.btnMakePrimary.TabIndex = 3
        Me.btnMakePrimary.Text = "Make Primary"
        Me.btnMakePrimary.UseVisualStyleBackColor = True
        '
        'lblAddress
        '
        Me.lblAddress.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAddress.Location = New System.Drawing.Point(16, 28)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(334, 156)
        Me.lblAddress.TabIndex = 0
        '
        'btnEditAddress
        '
        Me.btnEditAddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditAddress.Enabled = False
        Me.btnEditAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEditAddress.Location = New System.Drawing.Point(114, 196)
        Me.btnEditAddress.Name = "btnEditAddress"
        Me.btnEditAddress.Size = New System.Drawing.Size(86, 31)
        Me.btnEditAddress.TabIndex = 2
        Me.btnEditAddress.Text = "&Edit..."
        Me.btnEditAddress.UseVisualStyleBackColor = True
        '
        'orderTypeGroupBox
        '
        Me.orderTypeGroupBox.Controls.Add(Me.orderTypeLabel)
        Me.orderTypeGroupBox.Controls.Add(Me.pickupRadioButton)
        Me.orderTypeGroupBox.Controls.Add(Me.shipmentRadioButton)
        Me.orderTypeGroupBox.Location = New System.Drawing.Point(20, 529)
        Me.orderTypeGroupBox.Name = "orderTypeGroupBox"
        Me.orderTypeGroupBox.Size = New System.Drawing.Size(379, 35)
        Me.orderTypeGroupBox.TabIndex = 6
        Me.orderTypeGroupBox.TabStop = False
        '
        'orderTypeLabel
        '
        Me.orderTypeLabel.AutoSize = True
        Me.orderTypeLabel.Location = New System.Drawing.Point(13, 15)
        Me.orderTypeLabel.Name = "orderTypeLabel"
        Me.orderTypeLabel.Size = New System.Drawing.Size(74, 14)
        Me.orderTypeLabel.TabIndex = 2
        Me.orderTypeLabel.Text = "Order Type:"
        '
        'pickupRadioButton
        '
        Me.pickupRadioButton.AutoSize = True
        Me.pickupRadioButton.Location = New System.Drawing.Point(189, 13)
        Me.pickupRadioButton.Name = "pickupRadioButton"
        Me.pickupRadioButton.Size = New System.Drawing.Size(60, 18)
        Me.pickupRadioButton.TabIndex = 1
        Me.pickupRadioButton.Text = "Pickup"
        Me.pickupRadioButton.UseVisualStyleBackColor = True
        '
        'shipmentRadioButton
        '
        Me.shipmentRadioButton.AutoSize = True
        Me.shipmentRadioButton.Location = New System.Drawing.Point(106, 13)
        Me.shipmentRadioButton.Name = "shipmentRadioButton"
        Me.shipmentRadioButton.Size = New System.Drawing.Size(77, 18)
        Me.shipmentRadioButton.TabIndex = 0
        Me.shipmentRadioButton.Text = "Shipment"
        Me.shipmentRadioButton.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.progressBar, Me.statusBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 573)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(668, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'progressBar
        '
        Me.progressBar.Enabled = False
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(100, 16)
        Me.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.progressBar.Visible = False
        '
        'statusBar
        '
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(0, 17)
        Me.statusBar.Visible = False
        '
        'Line3D1
        '
        Me.Line3D1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Line3D1.Location = New System.Drawing.Point(3, 521)
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.Size = New System.Drawing.Size(668, 10)
        Me.Line3D1.TabIndex = 0
        Me.Line3D1.TabStop = False
        Me.Line3D1.Text = "Line3D1"
        '
        'ShipForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(668, 595)
        Me.ControlBox = False
        Me.Controls.Add(Me.Line3D1)
        Me.Controls.Add(Me.orderTypeGroupBox)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(620, 350)
        Me.Name = "ShipForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "lorlaVel Create Order"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tabOrder.ResumeLayout(False)
        Me.pageOptions.ResumeLayout(False)
        Me.pageOptions.PerformLayout()
        Me.destinationGroupBox.ResumeLayout(False)
        Me.orderTypeGroupBox.ResumeLayout(False)
        Me.orderTypeGroupBox.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Line3D1 As LorlaVel.Controls.Line3D
    Friend WithEvents shipRateWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents cbShipLocations As ComboBox
    Friend WithEvents lblShipWait As Label
    Friend WithEvents lbShipService As ShipServiceListBox
    Friend WithEvents btnEditAddress As Button
    Friend WithEvents destinationGroupBox As GroupBox
    Friend WithEvents lblAddress As Label
    Friend WithEvents btnMakePrimary As Button
    Friend WithEvents cbIsGift As CheckBox
    Friend WithEvents lblComment As Label
    Friend WithEvents txtComment As TextBox
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents progressBar As ToolStripProgressBar
    Friend WithEvents statusBar As ToolStripStatusLabel
    Friend WithEvents btnAddAddress As Button
    Friend WithEvents lblShipDate As Label
    Friend WithEvents dtShipDate As DateTimePicker
    Friend WithEvents lblChannel As Label
    Friend WithEvents cbChannel As ComboBox
    Friend WithEvents tabOrder As TabControl
    Friend WithEvents pageOptions As TabPage
    Friend WithEvents cbFulfillmentLocation As ComboBox
    Friend WithEvents lblFulfillmentLocation As Label
    Friend WithEvents pageCodes As TabPage
    Friend WithEvents txtGiftComment As TextBox
    Friend WithEvents lblGiftComment As Label
    Friend WithEvents lblInstructions As Label
    Friend WithEvents txtInstructions As TextBox
    Friend WithEvents orderTypeGroupBox As GroupBox
    Friend WithEvents pickupRadioButton As RadioButton
    Friend WithEvents shipmentRadioButton As RadioButton
    Friend WithEvents orderTypeLabel As System.Windows.Forms.Label
End Class
