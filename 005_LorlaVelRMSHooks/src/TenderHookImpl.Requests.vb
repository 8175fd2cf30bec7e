' Runs the checks that can stop a tender operation, where a False result means stop. PreTerm runs
' three checks in a fixed order and stops at the first one that fails. PreRequest asks for a
' missing birth date on sales with a loaded customer and saves it through the loyalty service.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS

Partial Public Class TenderHookImpl
    Inherits BaseHookImpl

    Protected Overridable Async Function PreTerm() As Task(Of Boolean)
        If CheckQuickSignup() = False Then Return False
        If CheckRequiredCustomer() = False Then Return False
        If Await CheckBirthdate() = False Then Return False
        Return True
    End Function

    Protected Async Function PreRequest() As Task(Of Boolean)
        If GetTransInfo().LoadedCustomer Is Nothing Then Return True
        ' Only transactions of type 1 are checked; every other type passes through.
        If Session.Transaction.TransactionType <> 1 Then Return True
        If HookUserSettings.Current.BirthDateRequired = True Then
            If GetTransInfo().LoadedCustomer.BirthDate Is Nothing Then

                Using form As New BirthDateForm
                    ' Cancelling the prompt is the only way this method returns False.
                    If form.ShowDialog() = DialogResult.Cancel Then Return False

                    With GetTransInfo()
                        .LoadedCustomer.BirthDate = form.BirthDate
                    End With
                    Try
                        Dim customer = GetTransInfo()
                        ' The loaded customer is replaced with the object the service returns from
                        ' the save.
                        customer.LoadedCustomer = Await LoyaltyClient.Service.CustomerResource.SaveAsync(GetTransInfo().LoadedCustomer)
                    Catch ex As Exception
                        ' A failed save shows a message but still returns True, and the birth date
                        ' stays set on the local customer.
                        RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", String.Format("Unable to update birthdate. {0}", ex.Message), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                    Return True
                End Using
            End If
        End If
        Return True
    End Function

End Class
