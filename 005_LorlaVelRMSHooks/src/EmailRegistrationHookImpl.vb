' Shows a quick-signup dialog for the transaction's loaded customer and passes the dialog's
' customer to CustomerChanged. It returns False only when the cashier cancels; every other path
' returns True.
Imports lorlaVel.Rms.Implementation
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS

Public Class EmailRegistrationHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(HookRoot.LoyaltyClient, session)
    End Sub

    ''' <summary>
    ''' Disabled hooks or an invalid database version skip the dialog entirely but still return
    ''' True, so neither blocks the caller.
    ''' </summary>
    Public Function Process() As Boolean
        If CheckForDisabledHooks() Then
            Return True
        End If

        If RMSHelpers.CheckForInvalidDbVersion() = True Then
            Return True
        End If

        Using qSignUp As New QuickSignup(LoyaltyClient)
            qSignUp.AutoDisplay = False
            qSignUp.Customer = GetTransInfo().LoadedCustomer
            qSignUp.CashierCode = Session.Cashier.Number

            If RMSHelpers.DisplayDialog(qSignUp) = DialogResult.Cancel Then
                RMSHelpers.SetFocusToRMS()
                Return False
            Else
                CustomerChanged(Me, New CustomerChangedEventArgs(qSignUp.Customer))
            End If

        End Using

        RMSHelpers.SetFocusToRMS()
        Return True
    End Function
End Class
