''' <summary>
''' Holds a line's product discount and order discount as decimals.
''' </summary>
Public Class LineDiscount

    Public Property ProductDiscount As Decimal
    Public Property OrderDiscount As Decimal

End Class
