' Runs the quick-signup hook. The disabled-hook and database-version checks return True early. It
' then shows the signup form with the cashier number. Cancel returns False; otherwise the new
' customer is raised through CustomerChanged and True is returned.
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core

Public Class QuickSignupHookImpl
    Inherits BaseHookImpl


    Public Sub New(session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean

        If CheckForDisabledHooks() Then Return True
        If POSConnector.RMS.RMSHelpers.CheckForInvalidDbVersion Then Return True

        Using form As New LorlaVel.POSConnector.Core.QuickSignup(LoyaltyClient)
            form.AutoDisplay = False
            form.CashierCode = Session.Cashier.Number
            If POSConnector.RMS.RMSHelpers.DisplayDialog(form) = DialogResult.Cancel Then
                POSConnector.RMS.RMSHelpers.SetFocusToRMS()
                Return False
            End If

            ' Read before the Using block disposes the form.
            CustomerChanged(Me, New CustomerChangedEventArgs(form.Customer))
        End Using

        POSConnector.RMS.RMSHelpers.SetFocusToRMS()
        Return True

    End Function

End Class
