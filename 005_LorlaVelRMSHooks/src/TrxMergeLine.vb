''' <summary>
''' Mutable record for one transaction line, carrying keys, quantity, price source, prices,
''' discounts and reason codes. The constructors set only the keys, price source, quantity and
''' new-line flag. Every other property starts at its type default (0, False or Nothing) until a
''' caller assigns it. All properties are plain get/set wrappers with no validation.
''' </summary>
Public Class TrxMergeLine
    ''' <summary>
    ''' Full constructor; the taxAlongParentKey argument is stored as TagAlongParentKey.
    ''' </summary>
    Sub New(lookupCode As String, externalKey As String, priceSource As Integer, quantity As Decimal, newLine As Boolean, taxAlongParentKey As String)
        Me._lookupCode = lookupCode
        Me._externalKey = externalKey
        Me._priceSource = priceSource
        Me._quantity = quantity
        Me._newLine = newLine
        Me._tagAlongParentKey = taxAlongParentKey
    End Sub

    ''' <summary>
    ''' Short form for lines known only by external key: LookupCode and TagAlongParentKey stay
    ''' Nothing, so code reading them must handle that.
    ''' </summary>
    Sub New(externalKey As String, priceSource As Integer, quantity As Decimal, newLine As Boolean)
        Me._externalKey = externalKey
        Me._priceSource = priceSource
        Me._quantity = quantity
        Me._newLine = newLine
    End Sub

    ''' <summary>
    ''' No constructor assigns this, so it reads 0 until a caller sets it.
    ''' </summary>
    Private _lineId As Integer
    Public Property LineId() As Integer
        Get
            Return _lineId
        End Get
        Set(value As Integer)
            _lineId = value
        End Set
    End Property

    Private _lookupCode As String
    Public Property LookupCode() As String
        Get
            Return _lookupCode
        End Get
        Set(value As String)
            _lookupCode = value
        End Set
    End Property

    Private _externalKey As String
    Public Property ExternalKey() As String
        Get
            Return _externalKey
        End Get
        Set(value As String)
            _externalKey = value
        End Set
    End Property

    ''' <summary>
    ''' Starts False on every new instance, and this class never changes it.
    ''' </summary>
    Private _used As Boolean
    Public Property Used() As Boolean
        Get
            Return _used
        End Get
        Set(value As Boolean)
            _used = value
        End Set
    End Property

    Private _newLine As Boolean
    Public Property NewLine() As Boolean
        Get
            Return _newLine
        End Get
        Set(value As Boolean)
            _newLine = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Override is a Visual Basic keyword; defaults to False.
    ''' </summary>
    Private _override As Boolean
    Public Property [Override]() As Boolean
        Get
            Return _override
        End Get
        Set(value As Boolean)
            _override = value
        End Set
    End Property
    Private _priceSource As Integer
    Public Property PriceSource() As Integer
        Get
            Return _priceSource
        End Get
        Set(value As Integer)
            _priceSource = value
        End Set
    End Property

    ''' <summary>
    ''' FullPrice, Price, LineDiscount and OrderDiscount are independent: setting one never updates
    ''' the others, and all start at 0.
    ''' </summary>
    Private _fullPrice As Decimal
    Public Property FullPrice() As Decimal
        Get
            Return _fullPrice
        End Get
        Set(value As Decimal)
            _fullPrice = value
        End Set
    End Property

    Private _price As Decimal
    Public Property Price() As Decimal
        Get
            Return _price
        End Get
        Set(value As Decimal)
            _price = value
        End Set
    End Property
    Private _lineDiscount As Decimal
    Public Property LineDiscount() As Decimal
        Get
            Return _lineDiscount
        End Get
        Set(value As Decimal)
            _lineDiscount = value
        End Set
    End Property

    Private _orderDiscount As Decimal
    Public Property OrderDiscount() As Decimal
        Get
            Return _orderDiscount
        End Get
        Set(value As Decimal)
            _orderDiscount = value
        End Set
    End Property

    ''' <summary>
    ''' Set by both constructors; nothing rejects zero or negative values.
    ''' </summary>
    Private _quantity As Decimal
    Public Property Quantity() As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            _quantity = value
        End Set
    End Property


    ''' <summary>
    ''' Both reason codes start as Nothing, and no constructor takes them.
    ''' </summary>
    Private _discountReasonCode As String
    Public Property DiscountReasonCode() As String
        Get
            Return _discountReasonCode
        End Get
        Set(value As String)
            _discountReasonCode = value
        End Set
    End Property

    Private _returnReasonCode As String
    Public Property ReturnReasonCode() As String
        Get
            Return _returnReasonCode
        End Get
        Set(value As String)
            _returnReasonCode = value
        End Set
    End Property

    Private _tagAlongParentKey As String
    Public Property TagAlongParentKey() As String
        Get
            Return _tagAlongParentKey
        End Get
        Set(value As String)
            _tagAlongParentKey = value
        End Set
    End Property

End Class
