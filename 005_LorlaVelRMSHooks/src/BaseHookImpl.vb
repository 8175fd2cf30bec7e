' Builds loyalty-engine cart requests from the current point-of-sale session for the hook classes
' that derive from this base. BuildBaseCartAsync fills a Cart with the channel, the token, any
' loaded customer, the transaction reference and comment, the cashier, the lines and the payments.
' GetCalculatedCart and GetCommittedCart wrap the cart returned by BuildCartAsync in a calculation
' or commitment request; only the commitment passes committedLines True. The two client fields are
' Shared, so every hook instance uses the same clients.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports lorlaVel.Client
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.OrderProcessing
Imports Microsoft.SqlServer

Partial Public MustInherit Class BaseHookImpl

	Protected Async Function GetCalculatedCart() As Task(Of lorlaVel.Connectors.LoyaltyEngine.CartCalculation)
        Dim cart = Await BuildCartAsync()

		Dim cartCalc As New lorlaVel.Connectors.LoyaltyEngine.CartCalculation With {
		.Cart = cart
		}
		Return cartCalc

	End Function


	Protected Async Function GetCommittedCart() As Task(Of lorlaVel.Connectors.LoyaltyEngine.CartCommitment)
        Dim cart = Await BuildCartAsync(committedLines:=True)
		Dim cartCommit As New lorlaVel.Connectors.LoyaltyEngine.CartCommitment With {
		.Cart = cart
		}
		Return cartCommit

	End Function

	Protected Async Function BuildBaseCartAsync() As Task(Of lorlaVel.Connectors.LoyaltyEngine.Cart)

		Dim cart As New lorlaVel.Connectors.LoyaltyEngine.Cart()
        Dim transInfo = BaseHookImpl.GetTransInfo()

		cart.ChannelCode = (Await GetChannelAsync()).Code
        cart.Token = transInfo.Token

		' Customer details are copied only when a customer is loaded; otherwise cart.Customer
		' keeps the value a new Cart starts with.
		If Not transInfo.LoadedCustomer Is Nothing Then
			cart.Customer = New lorlaVel.Connectors.LoyaltyEngine.Customer
			cart.Customer.Id = transInfo.LoadedCustomer.Id
			cart.Customer.Code = transInfo.LoadedCustomer.Code
			cart.Customer.FirstName = transInfo.LoadedCustomer.FirstName
			cart.Customer.LastName = transInfo.LoadedCustomer.LastName
			cart.Customer.CompanyName = transInfo.LoadedCustomer.CompanyName
			cart.Customer.Address = transInfo.LoadedCustomer.Address
			cart.Customer.Phone1 = transInfo.LoadedCustomer.Phone1
            cart.Customer.EmailAddress = transInfo.LoadedCustomer.EmailAddress

            ' The price level is cleared only in the loaded-customer branch.
            cart.PriceLevelCode = Nothing
		End If

		cart.ReferenceNumber = Session.Transaction.ReferenceNumber
        cart.Comment = Session.Transaction.Comment
		cart.CashierCode = Session.Cashier.Number
		cart.Lines = BuildCartLines(False)
		cart.Payments = BuildCartPayments()
		Return cart

	End Function


	''' <summary>
	''' Returning Nothing from a Decimal function yields 0.
	''' </summary>
	Private Function GetMimimumReward() As Decimal
		Return Nothing
	End Function


	Protected Function GetLoyaltyClient() As ClientService.TransactionManagement
        ' Returns the Shared field, so each derived hook gets the same client instance.
        Return mLoyaltyClient

    End Function

    Protected Async Function GetChannelAsync() As Task(Of lorlaVel.Connectors.LoyaltyEngine.Channel)
        ' The web channel is used only when both hold: ExchangeID is nonzero and the connector
        ' setting is True. ExchangeID 0 always takes the default-channel branch.
        If Session.Transaction.ExchangeID <> 0 AndAlso LorlaVel.POSConnector.RMS.Configuration.RMSConnectorSettings.Current.DiscountWebExchangeTransactions Then
            Dim ti = GetTransInfo()
            Return ti.GetChannelOrDefault(Await LoyaltyClient.GetWebChannelAsync())
        Else
            Dim ti = GetTransInfo()
            ' If DefaultChannel is Nothing, a new empty Channel is passed as the fallback.
            Return ti.GetChannelOrDefault(If(LoyaltyClient.DefaultChannel, New lorlaVel.Connectors.LoyaltyEngine.Channel()))
        End If
    End Function


    Protected Shared mOrderProcessingClient As VSFramework.OrderProcessing.Client
Protected Shared mLoyaltyClient As lorlaVel.ClientService.TransactionManagement
End Class
