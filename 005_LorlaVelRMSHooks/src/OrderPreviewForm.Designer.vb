<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrderPreviewForm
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
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lbEntry = New System.Windows.Forms.DataGridView()
        Me.lblSubTotal = New System.Windows.Forms.Label()
        Me.lblSubTotalAmount = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Price = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SalePrice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Discount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OrderDiscount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExtendedPrice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.lbEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(661, 322)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(94, 31)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lbEntry
        '
        Me.lbEntry.AllowUserToAddRows = False
        Me.lbEntry.AllowUserToDeleteRows = False
        Me.lbEntry.AllowUserToOrderColumns = True
        Me.lbEntry.AllowUserToResizeRows = False
        Me.lbEntry.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbEntry.BackgroundColor = System.Drawing.Color.White
        Me.lbEntry.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lbEntry.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Description, Me.Quantity, Me.Price, Me.SalePrice, Me.Discount, Me.OrderDiscount, Me.ExtendedPrice, Me.Tax})
        Me.lbEntry.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lbEntry.Location = New System.Drawing.Point(12, 16)
        Me.lbEntry.MultiSelect = False
        Me.lbEntry.Name = "lbEntry"
        Me.lbEntry.ReadOnly = True
        Me.lbEntry.RowHeadersVisible = False
        Me.lbEntry.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lbEntry.Size = New System.Drawing.Size(743, 300)
        Me.lbEntry.StandardTab = True
        Me.lbEntry.TabIndex = 2
        '
        'lblSubTotal
        '
        Me.lblSubTotal.AutoSize = True
        Me.lblSubTotal.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.lblSubTotal.Location = New System.Drawing.Point(32, 330)
        Me.lblSubTotal.Name = "lblSubTotal"
        Me.lblSubTotal.Size = New System.Drawing.Size(67, 19)
        Me.lblSubTotal.TabIndex = 3
        Me.lblSubTotal.Text = "Subtotal"
        '
        'lblSubTotalAmount
        '
        Me.lblSubTotalAmount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubTotalAmount.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.lblSubTotalAmount.Location = New System.Drawing.Point(3, 0)
        Me.lblSubTotalAmount.Name = "lblSubTotalAmount"
        Me.lblSubTotalAmount.Size = New System.Drawing.Size(156, 25)
        Me.lblSubTotalAmount.TabIndex = 4
        Me.lblSubTotalAmount.Text = "Label1"
        Me.lblSubTotalAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lblSubTotalAmount)
        Me.Panel1.Location = New System.Drawing.Point(105, 322)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(166, 31)
        Me.Panel1.TabIndex = 5
        '
        'Description
        '
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Description.Width = 250
        '
        'Quantity
        '
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.Name = "Quantity"
        Me.Quantity.ReadOnly = True
        Me.Quantity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Quantity.Width = 70
        '
        'Price
        '
        Me.Price.HeaderText = "Price"
        Me.Price.Name = "Price"
        Me.Price.ReadOnly = True
        Me.Price.Width = 70
        '
        'SalePrice
        '
        Me.SalePrice.HeaderText = "Sale Price"
        Me.SalePrice.Name = "SalePrice"
        Me.SalePrice.ReadOnly = True
        Me.SalePrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SalePrice.Width = 70
        '
        'Discount
        '
        Me.Discount.HeaderText = "Product Discount"
        Me.Discount.Name = "Discount"
        Me.Discount.ReadOnly = True
        Me.Discount.Width = 70
        '
        'OrderDiscount
        '
        Me.OrderDiscount.HeaderText = "Order Discount"
        Me.OrderDiscount.Name = "OrderDiscount"
        Me.OrderDiscount.ReadOnly = True
        Me.OrderDiscount.Width = 70
        '
        'ExtendedPrice
        '
        Me.ExtendedPrice.HeaderText = "Extended"
        Me.ExtendedPrice.Name = "ExtendedPrice"
        Me.ExtendedPrice.ReadOnly = True
        Me.ExtendedPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ExtendedPrice.Width = 70
        '
        'Tax
        '
        Me.Tax.HeaderText = "Tax"
        Me.Tax.Name = "Tax"
        Me.Tax.ReadOnly = True
        Me.Tax.Width = 50
        '
        'OrderPreviewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(770, 362)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblSubTotal)
        Me.Controls.Add(Me.lbEntry)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OrderPreviewForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OrderPreview"
        CType(Me.lbEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Private WithEvents lbEntry As System.Windows.Forms.DataGridView
    Friend WithEvents lblSubTotal As System.Windows.Forms.Label
    Friend WithEvents lblSubTotalAmount As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Quantity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Price As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SalePrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Discount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrderDiscount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExtendedPrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tax As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
