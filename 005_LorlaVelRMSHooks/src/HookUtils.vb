' Stores a transaction's Transaction, Order and OrderInfo objects as XML text in the b_OrderData
' table under its transaction number, reads them back, and checks a transaction's entries for one
' item entered with different taxable flags. SaveOrderData serializes each object that is present
' and inserts one row holding all three XML strings. Objects that are absent, or an order whose Id
' is 0, are written as empty strings. LoadOrderData reads the three columns separately and
' deserializes only the non-empty ones, so whatever SaveOrderData left empty comes back as
' Nothing. A shared completion flag is kept here for other code to set and read.
Imports System.Xml.Serialization
Imports System.IO
Imports LorlaVel.VSFramework.Data
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.Base.Data
Imports LorlaVel.VSFramework.Security
Imports System.Text
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

<ComVisible(False)> _
    Public Class HookUtils

#Region "Classes & Variables"

    Private Shared _clientId As Integer
    Private Shared _storeId As Integer
    Private Shared _deviceId As Integer
    Private Shared _stateList As List(Of lorlaVel.Connectors.LoyaltyEngine.State)
    Private Shared _countryList As List(Of lorlaVel.Connectors.LoyaltyEngine.Country)

    Public Const FullConnectorTitle As String = "lorlaVel POS Connector for RMS"
    Public Const ShortConnectorTitle As String = "lorlaVel POS Connector"


    ''' <summary>
    ''' Shared, so one value is seen by every caller in the process until it is set again.
    ''' </summary>
    Private Shared _completingTransaction As Boolean = False
#End Region

#Region "Properties"

    Public Shared Property CompletingTransaction() As Boolean
        Get
            Return _completingTransaction
        End Get
        Set(ByVal value As Boolean)
            _completingTransaction = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Shared Sub LoadOrderData(ByVal transactionNumber As Integer, _
                                    ByRef trx As Transaction, _
                                    ByRef order As Order, _
                                    ByRef info As OrderInfo)

        Dim transactionXml As String = Nothing
        Dim orderXml As String = Nothing
        Dim infoXml As String = Nothing

        ' Retrieve order data from database
        order = Nothing
        ' Order and info are cleared so that a missing column leaves them Nothing, but trx is not
        ' cleared and keeps whatever value the caller passed in.
        info = Nothing

        Using da As DataAccess = LorlaVel.VSFramework.Base.Data.DataConnector.Current.DataAccessFactory.Create()

            Dim retVal As Object
            Dim sql As New StringBuilder

            sql.AppendFormat("SELECT [TransactionXml] FROM [b_OrderData] WHERE [TransactionNumber] = '{0}'", transactionNumber)
            retVal = da.ExecuteScalar(sql.ToString())
            ' A DBNull column leaves the string Nothing, and the deserialization steps below then
            ' skip that object.
            If Not Convert.IsDBNull(retVal) Then
                transactionXml = CStr(retVal)
            End If

            ' Clears the builder so the next query replaces the previous one instead of being
            ' appended to it.
            sql.Length = 0
            sql.AppendFormat("SELECT [OrderXml] FROM [b_OrderData] WHERE [TransactionNumber] = '{0}'", transactionNumber)
            retVal = da.ExecuteScalar(sql.ToString())
            If Not Convert.IsDBNull(retVal) Then
                orderXml = CStr(retVal)
            End If

            sql.Length = 0
            sql.AppendFormat("SELECT [InfoXml] FROM [b_OrderData] WHERE [TransactionNumber] = '{0}'", transactionNumber)
            retVal = da.ExecuteScalar(sql.ToString())
            If Not Convert.IsDBNull(retVal) Then
                infoXml = CStr(retVal)
            End If

            da.Complete()
        End Using

        ' An empty string is what SaveOrderData stores for an absent object, so it is treated the
        ' same as a null column.
        If Not String.IsNullOrEmpty(transactionXml) Then
            Dim stringReader As New StringReader(transactionXml)
            Dim xmlReader As New XmlSerializer(GetType(Transaction))
            trx = CType(xmlReader.Deserialize(stringReader), Transaction)
        End If

        If Not String.IsNullOrEmpty(orderXml) Then
            Dim stringReader As New StringReader(orderXml)
            Dim xmlReader As New XmlSerializer(GetType(Order))
            order = CType(xmlReader.Deserialize(stringReader), Order)
        End If

        If Not String.IsNullOrEmpty(infoXml) Then
            Dim stringReader As New StringReader(infoXml)
            Dim xmlReader As New XmlSerializer(GetType(OrderInfo))
            info = CType(xmlReader.Deserialize(stringReader), OrderInfo)
        End If

    End Sub

    Public Shared Sub SaveOrderData(ByVal transactionNumber As Integer, _
                                     ByVal trx As Transaction, _
                                     ByVal order As Order, _
                                     ByVal info As OrderInfo)

        Dim transactionXml As New StringBuilder
        Dim orderXml As New StringBuilder
        Dim infoXml As New StringBuilder

        If trx IsNot Nothing Then
            Dim stringWriter As New StringWriter(transactionXml)
            Dim xmlDocument As New XmlSerializer(GetType(Transaction))
            xmlDocument.Serialize(stringWriter, trx)
        End If

        ' An order with Id 0 is treated as absent and stored as an empty string, so LoadOrderData
        ' later returns Nothing for it.
        If order IsNot Nothing AndAlso order.Id <> 0 Then
            Dim stringWriter As New StringWriter(orderXml)
            Dim xmlDocument As New XmlSerializer(GetType(Order))
            xmlDocument.Serialize(stringWriter, order)
        End If

        If info IsNot Nothing Then
            Dim stringWriter As New StringWriter(infoXml)
            Dim xmlDocument As New XmlSerializer(GetType(OrderInfo))
            xmlDocument.Serialize(stringWriter, info)
        End If

        Using da As DataAccess = LorlaVel.VSFramework.Base.Data.DataConnector.Current.DataAccessFactory.Create()
            Dim sql As New StringBuilder
            sql.AppendFormat("INSERT [b_OrderData] ([TransactionNumber], [TransactionXml], [OrderXml], [InfoXml]) VALUES ({0}, '", transactionNumber)
            ' Single quotes are doubled so XML text such as it's becomes it''s and stays inside
            ' the SQL string literal.
            sql.Append(transactionXml.ToString().Replace("'", "''"))
            sql.Append("','")
            sql.Append(orderXml.ToString().Replace("'", "''"))
            sql.Append("','")
            sql.Append(infoXml.ToString().Replace("'", "''"))
            sql.Append("')")

            da.Execute(sql.ToString())

            da.Complete()
        End Using
    End Sub

    ''' <summary>
    ''' The transaction is late-bound; it needs Entries with 1-based indexing, and each entry needs
    ''' QuantityPurchased, Taxable and Item.ItemLookupCode. The result is a boxed Boolean.
    ''' </summary>
    Public Shared Function AreTaxableFlagsConflictingInOrder(ByVal transaction As Object, ByRef mismatchedLookupCode As String) As Object
        For trxCounter As Integer = 1 To transaction.Entries.Count
            ' Entries with zero quantity are ignored on both sides of each comparison.
            If transaction.Entries(trxCounter).QuantityPurchased <> 0 Then
                ' Starting after the outer index compares each pair once; for entries "A " taxable
                ' and "A" not taxable, the trimmed codes match and the result is True with "A".
                For matchCounter As Integer = trxCounter + 1 To transaction.Entries.Count
                    If transaction.Entries(matchCounter).QuantityPurchased <> 0 Then
                        If transaction.Entries(trxCounter).Item.ItemLookupCode.Trim() = transaction.Entries(matchCounter).Item.ItemLookupCode.Trim() Then
                            If transaction.Entries(trxCounter).Taxable <> transaction.Entries(matchCounter).Taxable Then
                                mismatchedLookupCode = transaction.Entries(trxCounter).Item.ItemLookupCode.Trim()
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' Reset on success, so the caller never sees a code from an earlier call.
        mismatchedLookupCode = ""
        Return False
    End Function


#End Region

End Class
