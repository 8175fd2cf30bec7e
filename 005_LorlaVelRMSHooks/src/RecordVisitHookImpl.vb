' Runs the record-visit hook. After the disabled-hook and database-version checks, it shows the
' visit form with the cashier number and, when a customer is loaded, that customer's code. Cancel
' returns False, otherwise True, with focus handed back to the POS.
Imports LorlaVel.POSConnector.Core
Imports System.Windows.Forms

Public Class RecordVisitHookImpl
    Inherits BaseHookImpl

    Public Sub New(session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean
        If CheckForDisabledHooks() Then Return True
        If POSConnector.RMS.RMSHelpers.CheckForInvalidDbVersion Then Return True

        Using form As New RecordVisit(LoyaltyClient)

            ' With no loaded customer, the account identifier is left unset.
            If GetTransInfo().LoadedCustomer IsNot Nothing Then
                form.AccountIdentifier = GetTransInfo().LoadedCustomer.Code
            End If

            form.CashierCode = Session.Cashier.Number

            If POSConnector.RMS.RMSHelpers.DisplayDialog(form) = DialogResult.Cancel Then
                POSConnector.RMS.RMSHelpers.SetFocusToRMS()
                Return False
            End If
        End Using

        POSConnector.RMS.RMSHelpers.SetFocusToRMS()
        Return True
    End Function
End Class
