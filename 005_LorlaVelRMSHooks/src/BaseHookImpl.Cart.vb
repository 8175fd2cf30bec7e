' Builds the loyalty cart-calculation request and resolves a sales channel from the current
' transaction state held in GetTransInfo and Session. CreateCartCalculation copies the loaded
' customer, the transaction reference and comment, and the cashier number into a new Cart, and
' takes its lines from BuildCartLines. GetChannelFromTrans chooses which fallback channel to hand
' to the transaction's channel lookup.
Imports lorlaVel.Connectors.LoyaltyEngine.Entities
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS

Partial Public MustInherit Class BaseHookImpl

    Protected Async Function CreateCartCalculation(hook As Object) As Task(Of CartCalculation)
        Dim cart As New Cart
        Dim transInfo = GetTransInfo()
        cart.ChannelCode = (Await GetChannelAsync()).Code
        cart.Token = transInfo.Token
        ' Customer data and the PriceLevelCode reset happen only when a customer is loaded;
        ' otherwise Customer and PriceLevelCode keep the Cart's defaults.
        If transInfo.LoadedCustomer IsNot Nothing Then
            cart.Customer = New Customer
            cart.Customer.Id = transInfo.LoadedCustomer.Id
            cart.Customer.Code = transInfo.LoadedCustomer.Code
            cart.Customer.FirstName = transInfo.LoadedCustomer.FirstName
            cart.Customer.LastName = transInfo.LoadedCustomer.LastName
            cart.Customer.CompanyName = transInfo.LoadedCustomer.CompanyName
            cart.Customer.Address1 = transInfo.LoadedCustomer.Address1
            cart.Customer.Address2 = transInfo.LoadedCustomer.Address2
            cart.Customer.City = transInfo.LoadedCustomer.City
            cart.Customer.State = transInfo.LoadedCustomer.State
            cart.Customer.PostalCode = transInfo.LoadedCustomer.PostalCode
            cart.Customer.Country = transInfo.LoadedCustomer.Country
            cart.Customer.Phone1 = transInfo.LoadedCustomer.Phone1
            cart.Customer.EmailAddress = transInfo.LoadedCustomer.EmailAddress
            cart.PriceLevelCode = Nothing
        End If
        cart.ReferenceNumber = Session.Transaction.ReferenceNumber
        cart.Comment = Session.Transaction.Comment
        cart.CashierCode = Session.Cashier.Number
        ' The hook object goes to BuildCartLines unchanged, so whatever lines that method returns
        ' become the cart's lines.
        cart.Lines = BuildCartLines(hook)
        Dim cc As New CartCalculation
        cc.Cart = cart
        Return cc
    End Function

    Protected Async Function GetChannelFromTrans() As Task(Of Channel)
        ' The web channel is the fallback only when the transaction has a nonzero ExchangeID and
        ' the connector setting is on; if either check fails, the default channel is used.
        If Session.Transaction.ExchangeID <> 0 AndAlso Configuration.RMSConnectorSettings.Current.DiscountWebExchangeTransactions Then
            Dim lorlavelTransaction = GetTransInfo()
            Return lorlavelTransaction.GetChannelOrDefault(Await LoyaltyClient.GetWebChannelAsync())
        Else
            Dim lorlavelTransaction = BaseHookImpl.GetTransInfo
            ' When DefaultChannel is Nothing, an empty Channel is passed instead, so
            ' GetChannelOrDefault always receives a non-null fallback.
            Return lorlavelTransaction.GetChannelOrDefault(If(LoyaltyClient.DefaultChannel, New Channel))
        End If
    End Function

End Class
