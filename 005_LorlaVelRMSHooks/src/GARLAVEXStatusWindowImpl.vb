' Builds the HTML for the point-of-sale status window from a cached XML layout and the register's
' current transaction and loyalty customer state. The host pushes values in through
' SetClientParameter and the CustomerId property, which either store them in private fields or
' reset the transaction's customer data. GetStatusHTML then loads the layout once in ReadMetaData,
' fills parallel label, value, format and class arrays in PopulateFields, and renders them as a
' six-row grid of three label/value pairs with an optional logo. Each value comes from
' GetProperty, which resolves a dotted name to a client field, the service state or, by
' reflection, a property of the current loyalty customer. Any failure while rendering is logged
' and replaced with a fixed notice.
Imports System.IO
Imports LorlaVel.POSConnector.Core.Extensions
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Logging
Imports System.Text
Imports System.Web
Imports LorlaVel.POSConnector.RMS.HookProcessing

Public Class GARLAVEXStatusWindowImpl
    Inherits LorlaVel.POSConnector.RMS.HookProcessing.BaseHook

    Public Const XmlNamespace As String = "http://www.statuswindow.example/2005/1/StatusWindow"
    ''' <summary>
    ''' Resolved against the folder of the executing assembly by ReadMetaData, not the working
    ''' directory.
    ''' </summary>
    Private Const MetaDataFile As String = "StatusMetaData.xml"
    ''' <summary>
    ''' Looked up by GetLogoUrl under the common application data folder; when it is absent the grid
    ''' renders without the outer logo table.
    ''' </summary>
    Private Const LogoFile As String = "companylogo.gif"
    ''' <summary>
    ''' Shared by every instance and cached after the first successful load; while deserialization
    ''' fails it stays Nothing, so the next render tries again.
    ''' </summary>
    Private Shared metadata As StatusMetaData = Nothing
    ''' <summary>
    ''' Custom date values equal to this date or to SqlDateTime.MinValue are stored as Nothing, so
    ''' their cells render empty.
    ''' </summary>
    Private ReadOnly _blankRMSDate As New Date(1899, 12, 30)
    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1805:DoNotInitializeUnnecessarily")> _
    Dim _customerId As Integer = 0

    Private Const INTERFACESAFE_FOR_UNTRUSTED_CALLER As Integer = 1
    Private Const INTERFACESAFE_FOR_UNTRUSTED_DATA As Integer = 2
    Private Const S_OK As Integer = 0

    Public Sub New()
        MyBase.New(LorlaVel.POSConnector.RMS.CompositeRoot.Client, Nothing)
    End Sub

    Public Property CustomerId() As Integer
        Get
            Return _customerId
        End Get
        Set(ByVal value As Integer)
            _customerId = value
            ' An id of zero, or one that differs from the transaction's recorded RMS customer,
            ' drops the loyalty customer and clears the transaction's customer id and shipping
            ' data. Setting the id the transaction already holds keeps them: with RMSCustomerId
            ' 42, setting 42 changes nothing else, while setting 7 clears all of it.
            If _customerId = 0 OrElse _customerId <> GetTransInfo.RMSCustomerId Then
                LoyaltyClient.ClearCustomer()
                GetTransInfo.RMSCustomerId = 0
                GetTransInfo.ShippingPrice = Nothing
                GetTransInfo.ShippingAddress = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores one host-supplied value for the next render. The name is lowercased before matching,
    ''' and because VB identifiers are case-insensitive, Quantity, StoreName and the rest assign the
    ''' private fields declared further down that GetProperty reads. A field is only written when
    ''' the new value differs, and unknown names are ignored.
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals")> _
    Public Sub SetClientParameter(ByVal parameterName As String, ByVal parameterValue As Object)
        ' Any exception, for example Integer.Parse rejecting the register number or a Nothing
        ' parameterValue, ends the call through the empty Catch and leaves the field as it was.
        Try

            Select Case parameterName.ToLower
                Case "totalqty"
                    Dim newTotalQuantity As Decimal
                    ' TryParse keeps bad text from changing the quantity: "3.5" stores 3.5, while
                    ' "abc" leaves the previous value.
                    If Decimal.TryParse(parameterValue.ToString, newTotalQuantity) AndAlso newTotalQuantity <> Quantity Then
                        Quantity = newTotalQuantity
                    End If
                Case "storename"
                    If StoreName <> parameterValue Then
                        StoreName = parameterValue
                    End If
                Case "registernumber"
                    Dim newRegisterNumber As Integer = Integer.Parse(parameterValue.ToString)
                    If newRegisterNumber <> RegisterNumber Then
                        RegisterNumber = newRegisterNumber
                    End If
                Case "cashiername"
                    If Cashier <> parameterValue Then
                        Cashier = parameterValue
                    End If
                Case "customtext1"
                    If CustomText1 <> parameterValue Then
                        CustomText1 = parameterValue
                    End If
                Case "customtext2"
                    If CustomText2 <> parameterValue Then
                        CustomText2 = parameterValue
                    End If
                Case "customtext3"
                    If CustomText3 <> parameterValue Then
                        CustomText3 = parameterValue
                    End If
                Case "customtext4"
                    If CustomText4 <> parameterValue Then
                        CustomText4 = parameterValue
                    End If
                Case "customtext5"
                    If CustomText5 <> parameterValue Then
                        CustomText5 = parameterValue
                    End If
                Case "customnumber1"
                    If CustomNumber1 <> parameterValue Then
                        CustomNumber1 = parameterValue
                    End If
                Case "customnumber2"
                    If CustomNumber2 <> parameterValue Then
                        CustomNumber2 = parameterValue
                    End If
                Case "customnumber3"
                    If CustomNumber3 <> parameterValue Then
                        CustomNumber3 = parameterValue
                    End If
                Case "customnumber4"
                    If CustomNumber4 <> parameterValue Then
                        CustomNumber4 = parameterValue
                    End If
                Case "customnumber5"
                    If CustomNumber5 <> parameterValue Then
                        CustomNumber5 = parameterValue
                    End If
                ' Each date case first checks for a change, then maps the blank sentinels to
                ' Nothing so GetFormattedValue yields Nothing and the cell shows &nbsp; instead of
                ' a date.
                Case "customdate1"
                    If CustomDate1 <> parameterValue Then
                        If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
                            CustomDate1 = Nothing
                        Else
                            CustomDate1 = parameterValue
                        End If
                    End If
                Case "customdate2"
                    If CustomDate2 <> parameterValue Then
                        If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
                            CustomDate2 = Nothing
                        Else
                            CustomDate2 = parameterValue
                        End If
                    End If
                Case "customdate3"
                    If CustomDate3 <> parameterValue Then
                        If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
                            CustomDate3 = Nothing
                        Else
                            CustomDate3 = parameterValue
                        End If
                    End If
                Case "customdate4"
                    If CustomDate4 <> parameterValue Then
                        If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
                            CustomDate4 = Nothing
                        Else
                            CustomDate4 = parameterValue
                        End If
                    End If
                Case "customdate5"
                    If CustomDate5 <> parameterValue Then
                        If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
                            CustomDate5 = Nothing
                        Else
                            CustomDate5 = parameterValue
                        End If
                    End If
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checks are ordered so Disabled wins over Offline, and an online client reports Online only
    ''' when it is the primary engine, otherwise Local. GetCssClass follows the same order when
    ''' picking the cell style.
    ''' </summary>
    Private Function GetServiceStatus() As String

        If Not LoyaltyClient.Enabled Then
            Return "Disabled"
        ElseIf Not LoyaltyClient.Online Then
            Return "Offline"
        ElseIf LoyaltyClient.PrimaryEngine Then
            Return "Online"
        Else
            Return "Local"
        End If

    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function GetLogoUrl() As String
        ' The result is the local file path itself, which GetStatusHTML writes directly into the
        ' img src.
        Dim logoFileName As String = IO.Path.Combine(IO.Path.Combine(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "lorlaVel"), "POSConnector"), LogoFile)
        If IO.File.Exists(logoFileName) Then
            Return logoFileName
        Else
            Return Nothing
        End If
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Function GetStatusHTML() As String

        ' When the header isn't blank and a local RMS customer is set but no loyalty customer is
        ' loaded, this notice replaces the whole grid and the metadata isn't read.
        If Not GetTransInfo.BlankHeader Then
            If LoyaltyClient.CurrentCustomer Is Nothing Then
                If Not _customerId = Nothing Then
                    Return "<div class='localcustomer'>You have selected a local Microsoft Dynamics RMS customer.<p>To use lorlaVel, select the customer using the lorlaVel 'Find Customer' button.</div>"
                End If
            End If
        End If
        Dim theHTML As String = ""
        Dim html As New StringBuilder
        Dim logoUrl As String = GetLogoUrl()

        Try

            ' Order matters: PopulateFields walks the metadata field list, and the title lookup
            ' below also needs metadata loaded.
            ReadMetaData()
            PopulateFields()

            ' The title is resolved like any field, so it can show client values or customer
            ' properties.
            Dim title As String = CStr(Me.GetProperty(metadata.Title.PropertyName))
            If Not String.IsNullOrEmpty(title) Then
                html.AppendFormat("<div class=""title"">{0}</div>", EncodeText(title))
            End If

            ' With a logo, the grid sits in the left cell of an outer one-row table whose right
            ' 160px cell holds the image; the closing tags further down are written under the same
            ' test.
            If Not logoUrl Is Nothing Then
                html.Append("<table cellpadding=""0"" cellspacing=""0"" padding=""0"" style=""width:100%"">")
                html.Append("<tr>")
                html.Append("<td>")
            End If


            html.Append("<table width=""100%"" height=""122"" border=""0"" cellpadding=""0"" cellspacing=""0"">")
            html.Append("<col width=""12%""/><col width=""21%"" /><col width=""12%""/><col width=""21%"" /><col width=""12%""/><col width=""21%"" />")
            ' Field ids run down the columns: row r shows fields r, r+6 and r+12, so row 0 shows
            ' 0, 6 and 12 and row 5 shows 5, 11 and 17. The third pair of columns therefore holds
            ' fields 12 to 17, the ones that default to loyaltyDataCell.
            For rowIndex As Integer = 0 To 5
                html.Append("<tr>")
                ' Labels and values are HTML-encoded, and empty ones become &nbsp; so the cells
                ' keep their height.
                html.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(rowIndex)), EncodeText(GetFormattedValue(rowIndex)), System.Web.HttpUtility.HtmlAttributeEncode(classNames(rowIndex)))
                html.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(rowIndex + 6)), EncodeText(GetFormattedValue(rowIndex + 6)), System.Web.HttpUtility.HtmlAttributeEncode(classNames(rowIndex + 6)))
                html.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(rowIndex + 12)), EncodeText(GetFormattedValue(rowIndex + 12)), System.Web.HttpUtility.HtmlAttributeEncode(classNames(rowIndex + 12)))
                html.Append("</tr>")
            Next
            html.Append("</table>")

            If logoUrl IsNot Nothing Then
                html.Append("</td>")
                html.Append("<td style=""width:160px"" align=""center"" valign=""middle"">")
                html.AppendFormat("<img border=""0"" width=""150"" src=""{0}"" />", logoUrl)
                html.Append("</td>")
                html.Append("</tr></table>")
            End If

            theHTML = html.ToString

        Catch ex As Exception
            ' Errors from loading metadata, reading properties or formatting all end here, so the
            ' window shows the fixed notice instead of partial HTML.
            Logger.LogErrorEx(ex, "StatusWindowBuilder.GetStatusHTML")
            theHTML = "<div class='notavailable'>Status window is not available at this time.</div>"
        End Try

        Return theHTML

    End Function

    ''' <summary>
    ''' Applies the field's composite format from metadata when one is set, e.g. "{0:N2}" with 3.456
    ''' gives "3.46"; otherwise the value's ToString is used. A format string that String.Format
    ''' rejects throws, and GetStatusHTML turns that into its notice.
    ''' </summary>
    Private Function GetFormattedValue(ByVal fieldId As Integer) As String

        ' Nothing here renders as &nbsp; through EncodeText.
        If values(fieldId) Is Nothing Then
            Return Nothing
        End If

        If Not String.IsNullOrEmpty(formats(fieldId)) Then
            Return String.Format(formats(fieldId), values(fieldId))
        End If

        Return values(fieldId).ToString

    End Function

    ''' <summary>
    ''' Empty and Nothing both become a non-breaking space; other text is HTML-encoded so characters
    ''' such as &lt; and &amp; display as text rather than markup.
    ''' </summary>
    Private Function EncodeText(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then
            Return "&nbsp;"
        End If
        Return HttpUtility.HtmlEncode(text)
    End Function

#Region " private methods "

    Private Sub ReadMetaData()
        If metadata Is Nothing Then
            metadata = XmlUtility.Deserialize(Of StatusMetaData)(System.IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), MetaDataFile))
        End If
    End Sub

    ''' <summary>
    ''' Parallel arrays indexed by field id, rebuilt on every PopulateFields call and read by
    ''' GetStatusHTML and GetFormattedValue.
    ''' </summary>
    Private labels() As String = Nothing
    Private values() As Object = Nothing
    Private formats() As String = Nothing
    Private classNames() As String = Nothing

    ''' <summary>
    ''' Per-instance values set by SetClientParameter and returned by GetProperty under the Client
    ''' prefix; they keep their last value between renders.
    ''' </summary>
    Private quantity As Decimal
    Private service As String
    Private storeName As String
    Private registerNumber As Integer
    Private cashier As String

    ''' <summary>
    ''' Typed as Object so whatever the host passed, text, number or date, reaches String.Format
    ''' unchanged.
    ''' </summary>
    Private customText1 As Object
    Private customText2 As Object
    Private customText3 As Object
    Private customText4 As Object
    Private customText5 As Object

    Private customNumber1 As Object
    Private customNumber2 As Object
    Private customNumber3 As Object
    Private customNumber4 As Object
    Private customNumber5 As Object

    Private customDate1 As Object
    Private customDate2 As Object
    Private customDate3 As Object
    Private customDate4 As Object
    Private customDate5 As Object


    Private Sub PopulateFields()

        ' Fresh arrays on every call, so a field dropped from the metadata doesn't keep a label or
        ' value from the previous render.
        labels = New String(18) {}
        values = New Object(18) {}
        formats = New String(18) {}
        classNames = New String(18) {}

        ' default style class names
        For i As Integer = 0 To 11
            classNames(i) = "dataCell"
        Next
        For i As Integer = 12 To 17
            classNames(i) = "loyaltyDataCell"
        Next

        If Not metadata Is Nothing Then

            For Each field As FieldMetaData In metadata.FieldMetaDataArray

                Dim i As Integer = field.FieldId
                ' Ids above 17 have no cell in the six-by-three grid and are skipped.
                If i <= 17 Then

                    labels(i) = field.Label.ToString

                    ' Class precedence is the default, then the metadata CssClass, then the state
                    ' class from GetCssClass, so a highlight or service-state class replaces the
                    ' configured one.
                    If Not String.IsNullOrEmpty(field.CssClass) Then
                        classNames(i) = field.CssClass
                    End If

                    Dim cssClass As String = GetCssClass(field.PropertyName)
                    If Not String.IsNullOrEmpty(cssClass) Then
                        classNames(i) = cssClass
                    End If

                    formats(i) = field.Format

                    ' A Nothing result leaves the value empty; a Boolean becomes "Yes" or "No"
                    ' before any format is applied.
                    Dim theValue As Object = GetProperty(field.PropertyName)
                    If Not theValue Is Nothing Then
                        If TypeOf theValue Is Boolean Then
                            values(i) = IIf(theValue = True, "Yes", "No")
                        Else
                            values(i) = theValue
                        End If
                    End If

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Resolves a dotted name such as Client.TotalQuantity or Customer.Name. The first segment is
    ''' matched case-sensitively; Client and System second segments are lowercased first, while
    ''' Customer segments go case-sensitively to reflection and the fallback names. Unknown Client
    ''' or Customer names give "" and an unknown System name gives Nothing, and both render as
    ''' &amp;nbsp;.
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals")> _
    Private Function GetProperty(ByVal propertyName As String) As Object

        Dim propParts() As String = propertyName.Split("."c)
        Select Case propParts(0)
            Case "Client"
                Select Case propParts(1).ToLower()
                    Case "servicestatus"
                        Return service

                    Case "totalquantity"
                        Return quantity

                    Case "storename"
                        Return storeName

                    Case "registernumber"
                        Return registerNumber

                    Case "cashiername"
                        Return cashier

                    Case "customtext1"
                        Return customText1

                    Case "customtext2"
                        Return customText2

                    Case "customtext3"
                        Return customText3

                    Case "customtext4"
                        Return customText4

                    Case "customtext5"
                        Return customText5

                    Case "customnumber1"
                        Return customNumber1

                    Case "customnumber2"
                        Return customNumber2

                    Case "customnumber3"
                        Return customNumber3

                    Case "customnumber4"
                        Return customNumber4

                    Case "customnumber5"
                        Return customNumber5

                    Case "customdate1"
                        Return customDate1

                    Case "customdate2"
                        Return customDate2

                    Case "customdate3"
                        Return customDate3

                    Case "customdate4"
                        Return customDate4

                    Case "customdate5"
                        Return customDate5

                    ' Combines the two tender flags of the transaction: both set gives "Gift Card,
                    ' Loyalty", only one gives its own name, neither gives "".
                    Case "tenders"
                        If GetTransInfo.GiftCardTender Then
                            If GetTransInfo.LoyaltyTender Then
                                Return "Gift Card, Loyalty"
                            Else
                                Return "Gift Card"
                            End If
                        Else
                            If GetTransInfo.LoyaltyTender Then
                                Return "Loyalty"
                            Else
                                Return ""
                            End If
                        End If

                    Case Else
                        Return ""
                End Select

            Case "System"
                Select Case propParts(1).ToLower()
                    Case "servicestatus"
                        Return GetServiceStatus()
                End Select

            Case "Customer"

                ' Without a local customer id no customer field is shown, even if the loyalty
                ' client still holds a customer.
                If _customerId = Nothing Then Return ""

                If LoyaltyClient.CurrentCustomer Is Nothing Then
                    Return ""
                End If

                ' Reflection is tried first, so a real customer property named Name wins over the
                ' fallback names below, which apply only when the path is missing or leads to
                ' Nothing.
                Dim value As Object = GetSubProperty(LoyaltyClient.CurrentCustomer, propParts)
                If Not value Is Nothing Then
                    Return value
                Else
                    Select Case propParts(1)
                        Case "Name"
                            Return LoyaltyClient.CurrentCustomer.ToLegacy.GetFullCustomerName
                        Case "ActiveClubMemberships"
                            ' Lists each club membership in the collection with its status and,
                            ' when present, its expiry, e.g. "Gold (Active), Silver (Active -
                            ' Expires: <short date>)". No status filter is applied here.
                            Dim memberships As New StringBuilder
                            For Each Membership As lorlaVel.Connectors.LoyaltyEngine.ClubMembershipSummary In LoyaltyClient.CurrentCustomer.ClubMemberships
                                memberships.Append(Membership.Club.Name)
                                If Membership.ExpirationDate.HasValue Then
                                    memberships.Append(String.Format(" ({0} - Expires: {1})", Membership.Status, Membership.ExpirationDate.Value.ToShortDateString))
                                Else
                                    memberships.AppendFormat(" ({0})", Membership.Status)
                                End If
                                memberships.Append(", ")
                            Next
                            ' Cutting two characters drops the trailing ", "; an empty collection
                            ' leaves the builder empty and returns "".
                            If memberships.Length >= 2 Then
                                memberships.Length = memberships.Length - 2
                            End If
                            Return memberships.ToString
                        Case "ActiveLoyaltyMemberships"
                            Dim memberships As New StringBuilder
                            ' Same joining pattern as the club list, using only each program's
                            ' name.
                            For Each membership As lorlaVel.Connectors.LoyaltyEngine.ProgramMembershipSummary In LoyaltyClient.CurrentCustomer.LoyaltyProgramMemberships
                                memberships.AppendFormat("{0}, ", membership.Program.Name)
                            Next
                            If memberships.Length >= 2 Then
                                memberships.Length = memberships.Length - 2
                            End If
                            Return memberships.ToString
                        Case "ActiveGroupMemberships"
                            Dim memberships As New StringBuilder
                            For Each membership As lorlaVel.Connectors.LoyaltyEngine.GroupMembershipSummary In LoyaltyClient.CurrentCustomer.SubscriberGroupMemberships
                                memberships.AppendFormat("{0}, ", membership.Group.Name)
                            Next
                            If memberships.Length >= 2 Then
                                memberships.Length = memberships.Length - 2
                            End If
                            Return memberships.ToString
                        Case Else
                            Return ""
                    End Select

                End If
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Walks the segments after the first as a chain of public property reads on each step's
    ''' runtime type, so a name like Customer.A.B reads CurrentCustomer.A and then its B. Returns
    ''' Nothing as soon as a property is missing or a step yields Nothing, which GetProperty takes
    ''' as the cue for its fallback names.
    ''' </summary>
    Private Function GetSubProperty(ByVal entity As Object, ByVal propParts() As String) As Object

        Dim o As Object = entity
        For i As Integer = 1 To propParts.Length - 1

            Dim p As System.Reflection.PropertyInfo = o.GetType.GetProperty(propParts(i))
            If p Is Nothing Then Return Nothing

            o = p.GetValue(o, Nothing)
            If o Is Nothing Then Return Nothing

        Next i
        Return o

    End Function

    ''' <summary>
    ''' Returns a state-based class that overrides the configured one: highlight when a gift card or
    ''' loyalty tender is on the transaction, and for service status the same check order as
    ''' GetServiceStatus. Nothing, returned for a primary online engine or any other name, keeps the
    ''' configured or default class. Names are matched case-insensitively.
    ''' </summary>
    Private Function GetCssClass(ByVal propertyName As String) As String
        Select Case propertyName.ToLower
            Case "client.tenders"
                Return IIf(GetTransInfo().LoyaltyTender OrElse GetTransInfo().GiftCardTender, "highlight", Nothing)
            Case "system.servicestatus"
                If Not LoyaltyClient.Enabled Then
                    Return "disabled-client"
                ElseIf Not LoyaltyClient.Online Then
                    Return "offline-server"
                Else
                    Return IIf(LoyaltyClient.PrimaryEngine, Nothing, "local-server")
                End If
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

End Class
