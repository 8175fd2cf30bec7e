' Fills a grid with one row per line of the calculated cart when the form loads, then shows the
' sum of the extended prices as a subtotal. CalculatedCart must be set before the form is shown,
' because Load reads it without a null check. The Description column takes whatever width the
' other seven columns leave, both at load and on every later resize. Discounted lines are drawn in
' a bold font that is created once, shared by all such rows and disposed with the form.
Imports LorlaVel.Connectors.LoyaltyEngine
Imports LorlaVel.Utilities

Public Class OrderPreviewForm
    Private ReadOnly _client As LorlaVel.POSConnector.Core.ILoyaltyClient
    Public Sub New(client As LorlaVel.POSConnector.Core.ILoyaltyClient)
        Guard.NotNull(client, "client", Nothing)
        Me._client = client

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Stays False until Load runs, so resize events raised earlier, such as during
    ''' InitializeComponent, leave the column widths alone.
    ''' </summary>
    Private handleResize As Boolean = False
    ''' <summary>
    ''' Created on the first discounted line and reused for the rest, then freed in the Disposed
    ''' handler.
    ''' </summary>
    Private _boldFont As Font
    Public Property CalculatedCart As CalculatedCart

    Private Sub lbEntry_Resize(sender As Object, e As EventArgs) Handles lbEntry.Resize
        If handleResize Then
            ' Description gets the grid width minus the seven other columns and 3 more pixels;
            ' e.g. a 900 px grid with 560 px of other columns gives 337.
            lbEntry.Columns("Description").Width = lbEntry.Width - (lbEntry.Columns("Quantity").Width + lbEntry.Columns("Price").Width + lbEntry.Columns("SalePrice").Width + lbEntry.Columns("Discount").Width + lbEntry.Columns("ExtendedPrice").Width + lbEntry.Columns("Tax").Width + lbEntry.Columns("OrderDiscount").Width + 3)
        End If
    End Sub
    Private Sub OrderPreviewForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        handleResize = True

        lbEntry.Columns("Description").Width = lbEntry.Width - (lbEntry.Columns("Quantity").Width + lbEntry.Columns("Price").Width + lbEntry.Columns("SalePrice").Width + lbEntry.Columns("Discount").Width + lbEntry.Columns("ExtendedPrice").Width + lbEntry.Columns("Tax").Width + lbEntry.Columns("OrderDiscount").Width + 3)

        Dim subtotal As Decimal = 0
        For Each line In CalculatedCart.Cart.Lines
            Dim idx As Integer = lbEntry.Rows.Add()
            Dim hasDiscount = False
            Dim NewFont As Font = Font
            ' A line counts as discounted when its line and order discounts sum above zero; e.g. 0
            ' and 1.50 makes the whole row bold.
            If (line.Discount + line.OrderDiscount) > 0 Then
                hasDiscount = True
                If _boldFont Is Nothing Then _boldFont = New Font(Font, FontStyle.Bold)
                NewFont = _boldFont
            End If

            Dim discountReasonCodeDisp = ""
            If hasDiscount Then
                If Not String.IsNullOrWhiteSpace(line.DiscountReasonCode) Then
                    discountReasonCodeDisp = String.Format(vbLf & "Discount Code: {0}", line.DiscountReasonCode)
                    ' Doubling the row height leaves room for the second text line holding the
                    ' reason code.
                    lbEntry.Rows(idx).Height = lbEntry.Rows(idx).Height * 2

                End If
                lbEntry.Rows(idx).Cells("Description").Value = line.ProductName & discountReasonCodeDisp
                lbEntry.Rows(idx).Cells("Description").Style.WrapMode = DataGridViewTriState.True
                lbEntry.Rows(idx).Cells("Description").Style.Alignment = DataGridViewContentAlignment.TopLeft
            Else
                lbEntry.Rows(idx).Cells("Description").Value = line.ProductName.ToString
            End If
            ' Extended price is NetPrice times quantity, not Price or SalePrice; e.g. 3 units at
            ' 4.25 gives 12.75, which also feeds the subtotal.
            Dim ext As Decimal = line.Quantity * (line.NetPrice)
            lbEntry.Rows(idx).Cells("Description").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("Description").Style.Alignment = DataGridViewContentAlignment.TopLeft
            lbEntry.Rows(idx).Cells("Quantity").Value = line.Quantity
            lbEntry.Rows(idx).Cells("Quantity").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("Quantity").Style.Alignment = DataGridViewContentAlignment.TopRight
            lbEntry.Rows(idx).Cells("Price").Value = line.Price
            lbEntry.Rows(idx).Cells("Price").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("Price").Style.Format = "C"
            lbEntry.Rows(idx).Cells("Price").Style.Alignment = DataGridViewContentAlignment.TopRight

            lbEntry.Rows(idx).Cells("SalePrice").Value = line.SalePrice
            lbEntry.Rows(idx).Cells("SalePrice").Style.Format = "C3"
            lbEntry.Rows(idx).Cells("SalePrice").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("SalePrice").Style.Alignment = DataGridViewContentAlignment.TopRight

            ' Discounts are negated so they display as negative amounts, and C3 shows three
            ' decimal places.
            lbEntry.Rows(idx).Cells("Discount").Value = -line.Discount
            lbEntry.Rows(idx).Cells("Discount").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("Discount").Style.Format = "C3"
            lbEntry.Rows(idx).Cells("Discount").Style.Alignment = DataGridViewContentAlignment.TopRight
            lbEntry.Rows(idx).Cells("OrderDiscount").Value = -line.OrderDiscount
            lbEntry.Rows(idx).Cells("OrderDiscount").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("OrderDiscount").Style.Format = "C3"
            lbEntry.Rows(idx).Cells("OrderDiscount").Style.Alignment = DataGridViewContentAlignment.TopRight
            lbEntry.Rows(idx).Cells("ExtendedPrice").Value = ext
            lbEntry.Rows(idx).Cells("ExtendedPrice").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("ExtendedPrice").Style.Alignment = DataGridViewContentAlignment.TopRight
            lbEntry.Rows(idx).Cells("ExtendedPrice").Style.Format = "C"
            ' Tax is the sum of every tax detail amount, or zero when the line has no details.
            lbEntry.Rows(idx).Cells("Tax").Value = If(line.TaxDetails Is Nothing, 0D, line.TaxDetails.Sum(Function(t) t.Amount))
            lbEntry.Rows(idx).Cells("Tax").Style.Font = NewFont
            lbEntry.Rows(idx).Cells("Tax").Style.Alignment = DataGridViewContentAlignment.TopCenter
            lbEntry.Rows(idx).Cells("Tax").Style.Format = "C"
            subtotal = subtotal + ext
        Next
        ' The subtotal excludes tax, since only extended prices were added.
        lblSubTotalAmount.Text = subtotal.ToString("C")
    End Sub

    Private Sub OrderPreviewForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Disposes only the font this form created; the form's own Font is left alone.
        If _boldFont IsNot Nothing Then _boldFont.Dispose()
    End Sub
End Class
