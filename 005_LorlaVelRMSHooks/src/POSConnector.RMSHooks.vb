' Builds loyalty-engine cart requests from the current RMS transaction and gates the discount step
' on customer checks. BuildCartCalculation and both hook handlers read and update the shared
' transaction info returned by GetTransInfo, which holds the loaded customer and the token.
' GetTransactionChannelAsync chooses which channel that info falls back to. HandleEndDiscountAsync
' may prompt for a missing birth date and save it back through the loyalty client before
' discounting continues.
Imports LorlaVel.Connectors.LoyaltyEngine.Entities
Imports LorlaVel.Logic
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS

Partial Public MustInherit Class BaseHookImpl
    ''' <summary>
    ''' The cart's Customer is only created when a customer is loaded, so carts for anonymous
    ''' transactions carry no customer at all.
    ''' </summary>
    Protected Shared Async Function BuildCartCalculation(ByVal connector As POSConnector.RMS.POSConnector, ByVal cartLines As CartLine()) As Task(Of CartCalculation)
        Dim cart As New Cart
        Dim ti = GetTransInfo()
        ' The channel code comes from connector.GetChannelAsync, not from
        ' GetTransactionChannelAsync below.
        cart.ChannelCode = (Await connector.GetChannelAsync).Code
        cart.Token = ti.Token
        If ti.LoadedCustomer IsNot Nothing Then
            cart.Customer = New Customer
            cart.Customer.Id = ti.LoadedCustomer.Id
            cart.Customer.Code = ti.LoadedCustomer.Code
            cart.Customer.FirstName = ti.LoadedCustomer.FirstName
            cart.Customer.LastName = ti.LoadedCustomer.LastName
            cart.Customer.CompanyName = ti.LoadedCustomer.CompanyName
            cart.Customer.Address1 = ti.LoadedCustomer.Address1
            cart.Customer.Address2 = ti.LoadedCustomer.Address2
            cart.Customer.City = ti.LoadedCustomer.City
            cart.Customer.State = ti.LoadedCustomer.State
            cart.Customer.PostalCode = ti.LoadedCustomer.PostalCode
            cart.Customer.Country = ti.LoadedCustomer.Country
            cart.Customer.Phone1 = ti.LoadedCustomer.Phone1
            cart.Customer.EmailAddress = ti.LoadedCustomer.EmailAddress
            ' PriceLevelCode is cleared only when a customer is attached; otherwise it keeps
            ' whatever value a new Cart starts with.
            cart.PriceLevelCode = Nothing
        End If

        cart.ReferenceNumber = connector.Session.Transaction.ReferenceNumber
        cart.Comment = connector.Session.Transaction.Comment
        cart.CashierCode = connector.Session.Cashier.Number

        ' The connector converts the POS lines into cart lines.
        cart.Lines = connector.BuildCartLines(cartLines)
        Return New CartCalculation With {.Cart = cart}

    End Function

    Protected Shared Async Function GetTransactionChannelAsync(ByVal connector As POSConnector.RMS.POSConnector) As Task(Of Channel)
        ' Web exchange transactions (ExchangeID not 0) use the web channel as the fallback only
        ' when the setting is enabled. Otherwise the fallback is the client's DefaultChannel, or a
        ' new empty Channel when that is Nothing.
        If connector.Session.Transaction.ExchangeID <> 0 AndAlso POSConnector.RMS.Configuration.RMSConnectorSettings.Current.DiscountWebExchangeTransactions Then
            Return GetTransInfo().GetChannelOrDefault(Await connector.LoyaltyClient.GetWebChannelAsync())
        End If

        Dim ti = GetTransInfo()
        Return ti.GetChannelOrDefault(If(connector.LoyaltyClient.DefaultChannel, New Channel()))

    End Function

End Class

Partial Public Class TenderHookImpl
    Inherits BaseHookImpl

    Public Shared Sub HandleBeginDiscount()

    End Sub

    Public Async Function HandleBeginDiscountAsync(connector As POSConnector.RMS.POSConnector) As Task(Of Boolean)
        ' The checks run in order and stop at the first failure, so CheckBirthdate is awaited only
        ' after both earlier checks pass.
        If Not Me.CheckQuickSignup() Then Return False
        If Not Me.CheckRequiredCustomer() Then Return False
        If Not Await Me.CheckBirthdate() Then Return False

        Return True

    End Function


    Public Shared Sub HandleEndDiscount(ByVal Connector As POSConnector.RMS.POSConnector)

    End Sub

    ' leverages this delegate to add prompting for birthday info
    Public Shared Async Function HandleEndDiscountAsync(ByVal Connector As POSConnector.RMS.POSConnector, ByVal tokenSource As System.Threading.CancellationTokenSource) As Task(Of Boolean)
        ' Each of these guards returns True, letting the discount proceed without any prompt.
        If GetTransInfo.LoadedCustomer Is Nothing Then
            Return True
        End If
        If Connector.Session.Transaction.TransactionType <> 1 Then
            Return True
        End If
        If Not HookUserSettings.Current.BirthDateRequired Then
            Return True
        End If

        Dim _birthDate As DateTime? = GetTransInfo.LoadedCustomer.BirthDate
        If _birthDate.HasValue Then
            Return True
        End If

        Using dlg As New BirthDateForm()
            ' Cancelling the dialog returns False.
            If dlg.ShowDialog() = DialogResult.Cancel Then
                Return False
            End If

            ' The birth date is set on the loaded customer before saving, so it stays set locally
            ' even if the save fails.
            GetTransInfo.LoadedCustomer.BirthDate = dlg.BirthDate

            Try
                Dim ti = GetTransInfo()
                ' LoadedCustomer is replaced by the object the save returns.
                ti.LoadedCustomer =
                    Await _
                    Connector.LoyaltyClient.Service.CustomerResource.SaveAsync(GetTransInfo.LoadedCustomer)
            Catch ex As Exception
                ' A failed save only shows a warning, and the method still returns True.
                RMSHelpers.DisplayMessageBox("lorlaVel POS Connector",
                                              $"Unable to update birthdate. {ex.Message}",
                                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Using

        Return True
    End Function


End Class
