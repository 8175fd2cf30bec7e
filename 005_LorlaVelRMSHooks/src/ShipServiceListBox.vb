' Provides a list box that draws each shipping price itself rather than drawing item text. Every
' row shows a gradient background, the charge at bottom right, the service name at bottom left and
' the carrier name stacked above it. The constructor creates three fonts and hooks the draw
' handler, and Dispose releases those fonts. Items must be ShippingPrice objects or drawing fails
' on the cast.
Imports System.Drawing.Drawing2D
Imports LorlaVel.VSFramework.OrderProcessing

Public Class ShippingListItem
    Public Property Item As Object

    ''' <summary>
    ''' Returns Nothing instead of a description of the wrapped object.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nothing
    End Function
End Class

Public Class ShipServiceListBox
    Inherits System.Windows.Forms.ListBox

    Private chargeFont As Font
    Private carrierFont As Font
    Private serviceFont As Font

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        ' Fixed owner draw gives every row the same height and raises DrawItem for each visible
        ' row.
        DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        AddHandler DrawItem, New DrawItemEventHandler(AddressOf DrawService)

        chargeFont = New Font("Tahoma", 12, FontStyle.Bold)
        carrierFont = New Font("Tahoma", 7, FontStyle.Regular)
        serviceFont = New Font("Tahoma", 10, FontStyle.Bold)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Fonts are released only on explicit disposal, after the base control.
        If disposing Then
            chargeFont.Dispose()
            carrierFont.Dispose()
            serviceFont.Dispose()
        End If
    End Sub

    Protected Sub DrawService(sender As Object, e As DrawItemEventArgs)
        Dim list As ListBox = CType(sender, ListBox)
        e.DrawBackground()

        ' Index is -1 when an empty or focus-only area is drawn, and that case gets just the
        ' background and focus rectangle.
        If (e.Index >= 0 And list.Items.Count > 0) Then

            ' Shrinks the row by 2 pixels on each side so text does not touch the edges.
            Dim r As Rectangle = Rectangle.Inflate(e.Bounds, -2, -2)
            ' Throws InvalidCastException for any item that is not a ShippingPrice.
            Dim sp As ShippingPrice = CType(list.Items.Item(e.Index), ShippingPrice)

            Dim backColor As Color = Color.Beige
            Dim foreColor As Color = Color.LightGray
            ' When selected, both gradient ends get the same pale yellow, giving a flat fill;
            ' otherwise the row fades from beige to light gray top to bottom.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                backColor = Color.FromArgb(255, 255, 255, 192)
                foreColor = backColor
            End If

            Using brush As New LinearGradientBrush(e.Bounds, backColor, foreColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, e.Bounds)
            End Using

            Using textBrush As New SolidBrush(Color.Black)
                'draw the ship charges
                Dim drawText As String = sp.ShippingCharge.ToString("C")
                Dim size As SizeF = e.Graphics.MeasureString(drawText, chargeFont)
                e.Graphics.DrawString(drawText, chargeFont, textBrush,
                                      CType(r.Right - size.Width, Single),
                                      CType(r.Bottom - size.Height, Single))

                'draw the service
                size = e.Graphics.MeasureString(sp.ShippingService.Name, serviceFont)
                e.Graphics.DrawString(sp.ShippingService.Name, serviceFont, textBrush, r.Left, r.Bottom - size.Height)

                'draw the carrier (name)
                Dim carrierSizeF As SizeF = e.Graphics.MeasureString(sp.ShippingService.ShippingCarrier.Name, carrierFont)
                ' Placed above the service name using the service text's height, so the two lines
                ' stack without overlap at the bottom left.
                e.Graphics.DrawString(sp.ShippingService.ShippingCarrier.Name, carrierFont, textBrush, r.Left, r.Bottom - (size.Height + carrierSizeF.Height))
            End Using
        End If
        ' Drawn for every row, including index -1, so keyboard focus stays visible.
        e.DrawFocusRectangle()
    End Sub

End Class
