' Describes a status window as XML-serializable data: a root StatusMetaData holds a title, an
' array of field descriptions and a logo. XmlSerializer needs the public parameterless
' constructors and read/write properties shown. Element names come from the attributes where they
' are given and from the property names elsewhere.
Imports System.Xml.Serialization

''' <summary>
''' Sets the root element name and puts it in the namespace held by XmlNamespace.
''' </summary>
<XmlType("StatusMetaData"), XmlRoot("StatusMetaData", Namespace:=StatusMetaData.XmlNamespace)> _
Public Class StatusMetaData
    Public Const XmlNamespace As String = "http://www.teldalix.com/2005/1/StatusWindow"

    ''' <summary>
    ''' XmlSerializer requires a public parameterless constructor to build the object while reading.
    ''' </summary>
    Public Sub New()

    End Sub
    Private _titleMetaData As TitleMetaData
    Public Property Title() As TitleMetaData
        Get
            Return _titleMetaData
        End Get
        Set(ByVal value As TitleMetaData)
            _titleMetaData = value
        End Set
    End Property

    Private _rgFieldMetaData As FieldMetaData()
    ''' <summary>
    ''' Written as a Fields element holding one Field element per entry. Left Nothing when the XML
    ''' has no Fields element.
    ''' </summary>
    <XmlArray("Fields"), XmlArrayItem("Field")> _
    Public Property FieldMetaDataArray() As FieldMetaData()
        Get
            Return _rgFieldMetaData
        End Get
        Set(ByVal value As FieldMetaData())
            _rgFieldMetaData = value
        End Set
    End Property

    Private _logoMetaData As LogoMetaData
    Public Property Logo() As LogoMetaData
        Get
            Return _logoMetaData
        End Get
        Set(ByVal value As LogoMetaData)
            _logoMetaData = value
        End Set
    End Property


End Class

Public Class TitleMetaData
    Private _property As String
    ''' <summary>
    ''' Written as a Property element, the same name FieldMetaData uses for its own PropertyName.
    ''' </summary>
    <XmlElement("Property")> _
    Public Property PropertyName() As String
        Get
            Return Me._property
        End Get
        Set(ByVal value As String)
            _property = value
        End Set
    End Property

    Public Sub New()

    End Sub
End Class

Public Class FieldMetaData
    Private _fieldId As Integer
    ''' <summary>
    ''' Written as an ID element. Reading fails if its text is not an integer.
    ''' </summary>
    <XmlElement("ID")> _
    Public Property FieldId() As Integer
        Get
            Return _fieldId
        End Get
        Set(ByVal value As Integer)
            _fieldId = value
        End Set
    End Property

    Private _label As String
    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property

    Private _property As String
    ''' <summary>
    ''' Backing field for the Format property further down.
    ''' </summary>
    Private _displayFormat As String

    Private _cssClass As String
    Public Property CssClass() As String
        Get
            Return _cssClass
        End Get
        Set(ByVal value As String)
            _cssClass = value
        End Set
    End Property

    <XmlElement("Property")> _
    Public Property PropertyName() As String
        Get
            Return Me._property
        End Get
        Set(ByVal value As String)
            _property = value
        End Set
    End Property

    ''' <summary>
    ''' The brackets only quote the identifier, so the element is still named Format.
    ''' </summary>
    Public Property [Format]() As String
        Get
            Return _displayFormat
        End Get
        Set(ByVal value As String)
            _displayFormat = value
        End Set
    End Property

    Public Sub New()

    End Sub


End Class

Public Class LogoMetaData
    ''' <summary>
    ''' These defaults stay in place when the XML leaves out Width or Height, because XmlSerializer
    ''' sets only the properties it reads.
    ''' </summary>
    Private Const DefaultWidth As Integer = 100
    Private Const DefaultHeight As Integer = 75

    ''' <summary>
    ''' Written as a URL element instead of Url.
    ''' </summary>
    <XmlElement("URL")> _
    Public Property Url() As String
    Public Property Width() As Integer = DefaultWidth
    Public Property Height() As Integer = DefaultHeight
End Class
