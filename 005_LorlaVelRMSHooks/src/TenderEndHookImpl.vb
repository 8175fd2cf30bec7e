' Runs at tender end. When loyalty is enabled and the transaction holds gift card transactions, it
' sorts them by action and shows them in a processing dialog with the current customer's
' identifiers. It returns True on every path.
Imports LorlaVel.POSConnector.Core
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Dialogs

Public Class TenderEndHookImpl
    Inherits LorlaVel.POSConnector.RMS.HookProcessing.BaseHook

    Public Sub New(ByVal session As Object)
        MyBase.New(CompositeRoot.Client, session)

    End Sub

    Private _giftTransIndex As Integer = 0


    Public Function Process() As Boolean

        If Not LoyaltyClient.Enabled Then
            Return True
        End If

        Dim StoredValueTrans As List(Of TenderTransaction) = HookProcessing.BaseHook.GetTransInfo().GiftCardTransactionList
        If StoredValueTrans Is Nothing OrElse StoredValueTrans.Count = 0 Then
            Return True
        End If

        ' Sorts the list in place, ascending by Action, before it is handed to the dialog.
        StoredValueTrans.Sort(AddressOf OrderByAction)

        Using dlg As TenderTransactionProcessing = New TenderTransactionProcessing(LoyaltyClient)

            ' Customer identifiers are set only when a customer is attached.
            If LoyaltyClient.CurrentCustomer IsNot Nothing Then
                dlg.CustomerId = LoyaltyClient.CurrentCustomer.Id
                dlg.CustomerUid = LoyaltyClient.CurrentCustomer.Uid
            End If

            dlg.TransList = StoredValueTrans
            RMSHelpers.DisplayDialog(dlg)

        End Using
        Return True
    End Function

    ''' <summary>
    ''' Comparison for List.Sort that returns -1, 0 or 1. Because List.Sort is unstable, equal
    ''' actions keep no guaranteed order.
    ''' </summary>
    Private Function OrderByAction(ByVal x As TenderTransaction, ByVal y As TenderTransaction) As Integer
        If x.Action < y.Action Then
            Return -1
        ElseIf x.Action > y.Action Then
            Return 1
        Else
            Return 0
        End If

    End Function
End Class
