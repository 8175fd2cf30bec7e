' Runs the quick-edit hook for the customer loaded in the transaction. It returns True without
' acting if hooks are disabled, the database version is invalid, or no customer is loaded.
' Cancelling returns False; otherwise the edited customer is raised through CustomerChanged.
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core

Public Class QuickEditHookImpl
    Inherits BaseHookImpl

    Public Sub New(session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean

        If CheckForDisabledHooks() Then Return True
        If POSConnector.RMS.RMSHelpers.CheckForInvalidDbVersion Then Return True
        If GetTransInfo().LoadedCustomer Is Nothing Then Return True

        Using form As New LorlaVel.POSConnector.Core.QuickEdit(LoyaltyClient)
            form.AutoDisplay = False
            form.CashierCode = Session.Cashier.Number

            form.Customer = GetTransInfo().LoadedCustomer
            If POSConnector.RMS.RMSHelpers.DisplayDialog(form) = DialogResult.Cancel Then
                POSConnector.RMS.RMSHelpers.SetFocusToRMS()
                Return False
            End If

            ' Raised inside the Using block so form.Customer is read before the form is disposed.
            CustomerChanged(Me, New CustomerChangedEventArgs(form.Customer))
        End Using

        POSConnector.RMS.RMSHelpers.SetFocusToRMS()
        Return True

    End Function

End Class
