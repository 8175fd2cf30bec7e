/*
 * Sends gift card and loyalty currency requests to the payment API through one client that holds
 * the access key. Each public method fills only the CardRequest fields its operation needs, then
 * passes the route and request to one private PostAsync, which posts the request and returns the
 * client's task for the CardResponse. Fields left unset stay at their defaults: Guid.Empty for the
 * uids and null for the strings.
 */
using System;
using System.Threading;
using System.Threading.Tasks;
using LorlaVel.VSFramework.Payments;

namespace lorlaVel.Connectors.Payments
{
    /// <summary>
    /// Client of the payment API: gift cards by number and loyalty currency by customer.
    /// A refused request comes back as a CardResponse whose Status says why.
    /// </summary>
    public class PaymentService
    {
        private readonly RestClient _client;

        public PaymentService(string paymentApiUrl, string accessKey)
        {
            _client = new RestClient(paymentApiUrl) { AccessKey = accessKey };
        }

        public Task<CardResponse> GiftCardActivateAsync(Guid customerUid, string cardNumber, decimal amount, CancellationToken? token = null)
        {
            // Activation is the one gift card call tied to a customer; the credit and charge calls
            // set only the card number and amount.
            return PostAsync(ServiceRoutes.GiftCardActivate, new CardRequest { CustomerUid = customerUid, CardNumber = cardNumber, Amount = amount }, token);
        }

        public Task<CardResponse> GiftCardCreditAsync(string cardNumber, decimal amount, CancellationToken? token = null)
        {
            return PostAsync(ServiceRoutes.GiftCardCredit, new CardRequest { CardNumber = cardNumber, Amount = amount }, token);
        }

        public Task<CardResponse> GiftCardChargeAsync(string cardNumber, decimal amount, CancellationToken? token = null)
        {
            return PostAsync(ServiceRoutes.GiftCardCharge, new CardRequest { CardNumber = cardNumber, Amount = amount }, token);
        }

        public Task<CardResponse> CreditByUidAsync(Guid customerUid, decimal amount, CancellationToken? token = null)
        {
            // Credits loyalty currency by customer uid alone; no card number is set.
            return PostAsync(ServiceRoutes.LoyaltyCredit, new CardRequest { CustomerUid = customerUid, Amount = amount }, token);
        }

        public Task<CardResponse> RedeemByUidAsync(Guid customerUid, Guid commandUid, decimal amount, string tenderCode, CancellationToken? token = null)
        {
            // The one request that sets CommandUid and TenderCode; every other call leaves
            // CommandUid as Guid.Empty.
            return PostAsync(ServiceRoutes.LoyaltyRedeem, new CardRequest { CustomerUid = customerUid, CommandUid = commandUid, Amount = amount, TenderCode = tenderCode }, token);
        }

        /// <summary>
        /// Every request is posted here, so a change to this method affects all five public calls.
        /// </summary>
        private Task<CardResponse> PostAsync(string route, CardRequest request, CancellationToken? token)
        {
            return _client.PostAsync<CardRequest, CardResponse>(new RestRequest<CardRequest>(route, request), token);
        }
    }

    public class CardRequest
    {
        public Guid CustomerUid { get; set; }
        public Guid CommandUid { get; set; }
        public string CardNumber { get; set; }
        public decimal Amount { get; set; }
        public string TenderCode { get; set; }
    }
}

namespace LorlaVel.VSFramework.Payments
{
    public enum CardRequestStatus
    {
        /// <summary>
        /// Zero is the enum's default, so a CardResponse whose Status was never set reads as
        /// Success.
        /// </summary>
        Success = 0,
        Declined = 1,
        NotFound = 2,
        InsufficientFunds = 3,
        AlreadyActive = 4
    }

    /// <summary>
    /// The payment API's answer to a card request, with the balance after it.
    /// </summary>
    public class CardResponse
    {
        public CardRequestStatus Status { get; set; }
        public string Message { get; set; }
        public decimal CurrentBalance { get; set; }
    }
}
