// Stand-in for the request/response message classes of the maker's order-processing client
// (LorlaVel.VSFramework.OrderProcessing): the Async forms of operations whose sync form has out parameters
// take one request object and answer with one response object holding the result and the out values.
using System;
using System.Collections.Generic;

namespace LorlaVel.VSFramework.OrderProcessing
{
    public class AcknowledgeAlertNotificationRequest
    {
        public string clientKey; public int notificationId; public string externalUser; public DateTime utcNow;
        public AcknowledgeAlertNotificationRequest() { }
        public AcknowledgeAlertNotificationRequest(string clientKey, int notificationId, string externalUser, DateTime utcNow)
        {
            this.clientKey = clientKey; this.notificationId = notificationId; this.externalUser = externalUser; this.utcNow = utcNow;
        }
    }

    public class AcknowledgeAlertNotificationResponse
    {
        public bool AcknowledgeAlertNotificationResult; public List<ProblemReport> problems;
    }

    public class CalculateOrderRequest
    {
        public string clientKey; public Order order; public List<string> coupons; public List<int> excludedDiscountIds; public int? options;
    }

    public class CalculateOrderResponse
    {
        public Order CalculateOrderResult; public OrderInfo info; public List<ProblemReport> problems;
    }

    public class CalculateTransactionDiscountsRequest
    {
        public string clientKey; public Transaction transaction; public List<string> coupons; public List<int> excludedDiscountIds;
    }

    public class CalculateTransactionDiscountsResponse
    {
        public Transaction CalculateTransactionDiscountsResult; public OrderInfo info; public List<ProblemReport> problems;
    }

    public class GetActiveVisitTypesRequest
    {
        public string clientKey; public VisitType.Entities associatedEntities; public CustomerSignupPoints signupPoints;
    }

    public class GetActiveVisitTypesResponse
    {
        public List<VisitType> GetActiveVisitTypesResult; public string defaultTypeCode;
    }

    /// <summary>
    /// The activate, charge and credit requests share these six fields and add none; in this stub
    /// the subclass type only matches the parameter of the Async method in OrderProcessingClient,
    /// which copies the fields into the synchronous call instead of sending the request object as a
    /// message.
    /// </summary>
    public class GiftCardRequest
    {
        public string clientKey; public int customerId; public string cardNumber; public bool swiped; public int orderId; public decimal amount;
        public GiftCardRequest() { }
        public GiftCardRequest(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount)
        {
            this.clientKey = clientKey; this.customerId = customerId; this.cardNumber = cardNumber; this.swiped = swiped; this.orderId = orderId; this.amount = amount;
        }
    }

    public class GiftCardActivateRequest : GiftCardRequest
    {
        public GiftCardActivateRequest(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount)
            : base(clientKey, customerId, cardNumber, swiped, orderId, amount) { }
    }

    public class GiftCardChargeRequest : GiftCardRequest
    {
        public GiftCardChargeRequest(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount)
            : base(clientKey, customerId, cardNumber, swiped, orderId, amount) { }
    }

    public class GiftCardCreditRequest : GiftCardRequest
    {
        public GiftCardCreditRequest(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount)
            : base(clientKey, customerId, cardNumber, swiped, orderId, amount) { }
    }

    public class GiftCardBalanceRequest
    {
        public string clientKey; public string cardNumber; public bool swiped;
    }

    public class GiftCardActivateResponse
    {
        public bool GiftCardActivateResult; public decimal balance; public List<ProblemReport> problems;
    }

    public class GiftCardChargeResponse
    {
        public bool GiftCardChargeResult; public decimal balance; public List<ProblemReport> problems;
    }

    public class GiftCardCreditResponse
    {
        public bool GiftCardCreditResult; public decimal balance; public List<ProblemReport> problems;
    }

    public class GiftCardBalanceResponse
    {
        public decimal GiftCardBalanceResult; public List<ProblemReport> problems;
    }

    public class LoyaltyTenderCaptureByUidRequest
    {
        public string clientKey; public Guid customerUid; public decimal amount; public int order; public int balance;
        public LoyaltyTenderCaptureByUidRequest(string clientKey, Guid customerUid, decimal amount, int order, int balance)
        {
            this.clientKey = clientKey; this.customerUid = customerUid; this.amount = amount; this.order = order; this.balance = balance;
        }
    }

    public class LoyaltyTenderCaptureByUidResponse
    {
        public bool LoyaltyTenderCaptureByUidResult; public List<ProblemReport> problems;
    }

    public class LoyaltyTenderCreditByUidRequest
    {
        public string clientKey; public Guid customerUid; public decimal amount; public int order; public int balance;
        public LoyaltyTenderCreditByUidRequest(string clientKey, Guid customerUid, decimal amount, int order, int balance)
        {
            this.clientKey = clientKey; this.customerUid = customerUid; this.amount = amount; this.order = order; this.balance = balance;
        }
    }

    public class LoyaltyTenderCreditByUidResponse
    {
        public bool LoyaltyTenderCreditByUidResult; public List<ProblemReport> problems;
    }

    public class ProcessOrderRequest
    {
        public string clientKey; public int id;
        public ProcessOrderRequest(string clientKey, int id) { this.clientKey = clientKey; this.id = id; }
    }

    public class ProcessOrderResponse
    {
        public bool ProcessOrderResult; public List<ProblemReport> problems;
    }

    public class QuickSignupRequest
    {
        public string clientKey; public Customer searchCustomer; public string cashierCode; public CustomerSignupPoints signupSource;
        public Customer.Entities associatedEntities; public List<int> groupsToJoin;
    }

    public class QuickSignupResponse
    {
        public Customer QuickSignupResult; public List<ProblemReport> problems;
    }

    public class RecordVisitTransactionByAccountInfoRequest
    {
        public string clientKey; public string accountInfo; public string visitTypeCode; public CustomerSignupPoints signupSource;
        public string externalId; public string externalUser; public int quantity; public Customer.Entities associatedEntities;
    }

    public class RecordVisitTransactionByAccountInfoResponse
    {
        public VisitTransaction RecordVisitTransactionByAccountInfoResult; public Customer customer; public List<ProblemReport> problems;
    }

    public class SaveClubMembershipRequest
    {
        public string clientKey; public ClubMembership membership; public bool queueExceptions; public bool createEntities;
        public SaveClubMembershipRequest(string clientKey, ClubMembership membership, bool queueExceptions, bool createEntities)
        {
            this.clientKey = clientKey; this.membership = membership; this.queueExceptions = queueExceptions; this.createEntities = createEntities;
        }
    }

    public class SaveClubMembershipResponse
    {
        public ClubMembership SaveClubMembershipResult; public List<ProblemReport> problems;
    }

    public class SaveCustomerRequest
    {
        public string clientKey; public Customer customer; public bool queueExceptions; public bool createNeededEntities; public int options;
        public SaveCustomerRequest(string clientKey, Customer customer, bool queueExceptions, bool createNeededEntities, int options)
        {
            this.clientKey = clientKey; this.customer = customer; this.queueExceptions = queueExceptions; this.createNeededEntities = createNeededEntities; this.options = options;
        }
    }

    public class SaveCustomerResponse
    {
        public Customer SaveCustomerResult; public List<ProblemReport> problems;
    }

    public class SaveEventMembershipRequest
    {
        public string clientKey; public EventMembership membership; public bool queueExceptions; public bool createEntities;
        public SaveEventMembershipRequest(string clientKey, EventMembership membership, bool queueExceptions, bool createEntities)
        {
            this.clientKey = clientKey; this.membership = membership; this.queueExceptions = queueExceptions; this.createEntities = createEntities;
        }
    }

    public class SaveEventMembershipResponse
    {
        public EventMembership SaveEventMembershipResult; public List<ProblemReport> problems;
    }

    public class SavePaymentMethodRequest
    {
        public string clientKey; public int storeId; public PaymentMethod method; public bool queueExceptions; public bool createEntities;
        public SavePaymentMethodRequest(string clientKey, int storeId, PaymentMethod method, bool queueExceptions, bool createEntities)
        {
            this.clientKey = clientKey; this.storeId = storeId; this.method = method; this.queueExceptions = queueExceptions; this.createEntities = createEntities;
        }
    }

    public class SavePaymentMethodResponse
    {
        public PaymentMethod SavePaymentMethodResult; public List<ProblemReport> problems;
    }

    public class SaveShippingAddressRequest
    {
        public string clientKey; public ShippingAddress shippingAddress; public bool queueExceptions; public bool createEntities; public int saveOptions;
        public SaveShippingAddressRequest(string clientKey, ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, int saveOptions)
        {
            this.clientKey = clientKey; this.shippingAddress = shippingAddress; this.queueExceptions = queueExceptions; this.createEntities = createEntities; this.saveOptions = saveOptions;
        }
    }

    public class SaveShippingAddressResponse
    {
        public ShippingAddress SaveShippingAddressResult; public List<ProblemReport> problems;
    }

    public class SaveSubscriberGroupMembershipRequest
    {
        public string clientKey; public SubscriberGroupMembership membership; public bool queueExceptions; public bool createEntities;
        public SaveSubscriberGroupMembershipRequest(string clientKey, SubscriberGroupMembership membership, bool queueExceptions, bool createEntities)
        {
            this.clientKey = clientKey; this.membership = membership; this.queueExceptions = queueExceptions; this.createEntities = createEntities;
        }
    }

    public class SaveSubscriberGroupMembershipResponse
    {
        public SubscriberGroupMembership SaveSubscriberGroupMembershipResult; public List<ProblemReport> problems;
    }
}
