// Stand-in for the service contract of the maker's hosted order-processing service (WS14/OrderProcessing.svc):
// the operations the connector's callers use, each taking the device key first. Hosted by the loyalty
// services stand-in (stubs/LoyaltyService/OrderProcessingHost.cs) and called through OrderProcessingClient.
using System;
using System.Collections.Generic;
using System.ServiceModel;

namespace LorlaVel.VSFramework.OrderProcessing
{
    /// <summary>
    /// Each operation is declared only in its synchronous form, and the Task-returning forms exist
    /// only as methods of OrderProcessingClient, which wraps these calls, so neither the host nor
    /// the wire sees them; a svcutil-generated contract also declares an Async operation beside
    /// each synchronous one.
    /// </summary>
    [ServiceContract(Namespace = Ns.Value, Name = "OrderProcessing")]
    public interface IOrderProcessing
    {
        [OperationContract] DeviceRegistration RegisterDevice(string clientKey, string version, string registerNumber);
        [OperationContract] Client LoadClient(string clientKey, Client.Entities entities);
        [OperationContract] Device GetCurrentDevice(string clientKey);
        [OperationContract] void GetCurrentDeviceInfo(string clientKey, out int tenantId, out int deviceProfileId, out int deviceId);

        [OperationContract] List<Store> GetAllStores(string clientKey, Store.Entities associatedEntities);
        [OperationContract] Store LoadStore(string clientKey, int storeId, Store.Entities associatedEntities);
        [OperationContract] int StoreIdFromBusinessKey(string clientKey, string storeCode);
        [OperationContract] List<Location> GetPickupLocations(string clientKey, int storeId, Location.Entities entities);
        [OperationContract] List<Location> GetAllLocationsByStore(string clientKey, int storeId, Location.Entities associatedEntities, out int shippingDefaultId, out int pickupDefaultId);
        [OperationContract] List<Country> GetAllCountries(string clientKey, Country.Entities associatedEntities);
        [OperationContract] List<State> GetAllStates(string clientKey, State.Entities associatedEntities);
        [OperationContract] List<CityAndRegion> CustomerCityAndRegionFromPostalCode(string clientKey, string postalCode);
        [OperationContract] int ProductIdFromBusinessKey(string clientKey, string lookupCode);
        [OperationContract] StoreInventory LoadStoreInventory(string clientKey, int productId, bool allLocations, StoreInventory.Entities associatedEntities);

        [OperationContract] Customer LoadCustomer(string clientKey, int id, Customer.Entities entities);
        [OperationContract] Customer LoadCustomerFromUid(string clientKey, Guid uid, Customer.Entities entities);
        [OperationContract] Customer LoadCustomerFromAccountNumber(string clientKey, string accountNumber, Customer.Entities entities);
        [OperationContract] List<Customer> GetAllCustomersByEmailAddress(string clientKey, string emailAddress, Customer.Entities entities);
        [OperationContract] List<Customer> CustomerSearch(string clientKey, SearchRestriction restriction, int maxRows, Customer.Entities associatedEntities);
        [OperationContract] List<QuickSearchCustomer> QuickCustomerSearch(string clientKey, string searchCriteria, int maxRows);
        [OperationContract] List<QuickSearchCustomer> QuickCustomerSearchExact(string clientKey, string searchCriteria, int maxRows);
        [OperationContract] Customer SaveCustomer(string clientKey, Customer customer, bool queueExceptions, bool createNeededEntities, int options, out List<ProblemReport> problems);
        [OperationContract] Customer QuickSignup(string clientKey, Customer searchCustomer, string cashierCode, CustomerSignupPoints signupSource, Customer.Entities associatedEntities, List<int> groupsToJoin, out List<ProblemReport> problems);
        [OperationContract] bool CustomerAgeVerified(string clientKey, int customerId, Customer.AgeVerificationMethod method, string verifiedBy, DateTime? verificationDate, out List<ProblemReport> problems);
        [OperationContract] void AddCustomerNote(string clientKey, int customerId, CustomerNote note);

        [OperationContract] List<ShippingAddress> GetAllShippingAddressesByCustomer(string clientKey, int customerId, ShippingAddress.Entities entities);
        [OperationContract] List<ShippingAddress> GetAllShippingAddressesByCustomerUid(string clientKey, Guid customerUid, ShippingAddress.Entities entities);
        [OperationContract] ShippingAddress SaveShippingAddress(string clientKey, ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, int saveOptions, out List<ProblemReport> problems);
        [OperationContract] void DeleteShippingAddress(string clientKey, int id);
        [OperationContract] bool MakeShippingAddressPrimary(string clientKey, int addressId);
        [OperationContract] List<ShippingOptions> GetShippingPricesByLocation(string clientKey, int customerId, List<OrderPackage> packages, List<OrderLine> lines, bool webOrder, bool shipToLocation);

        [OperationContract] List<PaymentMethod> GetStorePaymentMethodsByCustomer(string clientKey, int storeId, int customerId, PaymentMethod.Entities entities);
        [OperationContract] PaymentMethod SavePaymentMethod(string clientKey, int storeId, PaymentMethod method, bool queueExceptions, bool createEntities, out List<ProblemReport> problems);

        [OperationContract] List<Club> GetAllClubs(string clientKey, Club.Entities entities);
        [OperationContract] ClubMembership SaveClubMembership(string clientKey, ClubMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems);
        [OperationContract] List<Event> GetAllEvents(string clientKey, Event.Entities entities);
        [OperationContract] EventMembership SaveEventMembership(string clientKey, EventMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems);
        [OperationContract] List<SubscriberGroup> GetAllSubscriberGroups(string clientKey, SubscriberGroup.Entities entities);
        [OperationContract] List<SubscriberGroup> GetAvailableStoreSubscriberGroups(string clientKey, CustomerSignupPoints points, SubscriberGroup.Entities entities);
        [OperationContract] List<SubscriberGroupMembership> GetAllSubscriberGroupMembershipsByCustomer(string clientKey, int id, SubscriberGroupMembership.Entities entities);
        [OperationContract] SubscriberGroupMembership SaveSubscriberGroupMembership(string clientKey, SubscriberGroupMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems);
        [OperationContract] void DeleteSubscriberGroupMembership(string clientKey, int id);

        [OperationContract] List<AlertNotification> GetActiveAlertNotifications(string clientKey, int customerId);
        [OperationContract] bool AcknowledgeAlertNotification(string clientKey, int notificationId, string externalUser, DateTime utcNow, out List<ProblemReport> problems);

        [OperationContract] List<Coupon> GetAllActiveCouponsByChannel(string clientKey, Order.Channels channels, Coupon.Entities associatedEntities);
        [OperationContract] List<CustomerCoupon> GetCouponsByCustomerUid(string clientKey, Guid customerUid, Coupon.Entities associatedEntities);
        [OperationContract] Coupon LoadCouponFromBusinessKey(string clientKey, string couponCode, Coupon.Entities associatedEntities);
        [OperationContract] bool RedeemCoupon(string clientKey, int id, int customerId, int quantity);
        [OperationContract] bool MarkCustomerCouponUsed(string clientKey, int id);
        [OperationContract] List<DiscountRule> GetStoreDiscountRulesByCustomerUid(string clientKey, Guid customerUid, Order.Channels channelFilter, DiscountRule.Entities associatedEntities);
        [OperationContract] bool RedeemDiscount(string clientKey, int id, int customerId, int quantity);
        [OperationContract] CustomerDiscounts FindSuggestedDiscountsByAccountInfo(string clientKey, string accountInfo, decimal amount, decimal quantity, Customer.Entities associatedEntities);
        [OperationContract] List<FrequentBuyerProgramBalance> GetFrequentBuyerProgramBalances(string clientKey, int customerId);
        [OperationContract] List<FrequentBuyerProgramBalance> GetFrequentBuyerProgramBalancesByCustomerUid(string clientKey, Guid customerUid);
        [OperationContract] List<FrequentBuyerProductBalance> GetFrequentBuyerProductBalances(string clientKey, int customerId, int programId);
        [OperationContract] List<QuantityLimit> GetCustomerQuantityLimits(string clientKey, int customerId, List<string> codesList);

        [OperationContract] List<VisitType> GetActiveVisitTypes(string clientKey, VisitType.Entities associatedEntities, CustomerSignupPoints signupPoints, out string defaultTypeCode);
        [OperationContract] VisitTransaction RecordVisitTransactionByAccountInfo(string clientKey, string accountInfo, string visitTypeCode, CustomerSignupPoints signupSource, string externalId, string externalUser, int quantity, Customer.Entities associatedEntities, out Customer customer, out List<ProblemReport> problems);
        [OperationContract] List<VisitTransaction> GetVisitTransactionsByCustomer(string clientKey, int customerId, VisitTransaction.Entities associatedEntities);
        [OperationContract] List<VisitTransaction> GetVisitTransactionsByCustomerUid(string clientKey, Guid customerUid, VisitTransaction.Entities associatedEntities);

        [OperationContract] Order CalculateOrder(string clientKey, Order order, List<string> coupons, List<int> excludedDiscountIds, int? options, out OrderInfo info, out List<ProblemReport> problems);
        [OperationContract] Order SubmitOrderWithInfo(string clientKey, Order order, OrderInfo info, bool queueExceptions, bool createNeededEntities, out List<ProblemReport> problems);
        [OperationContract] Order LoadOrder(string clientKey, int orderId, Order.Entities entities);
        [OperationContract] bool ProcessOrder(string clientKey, int id, out List<ProblemReport> problems);
        [OperationContract] bool CancelOrder(string clientKey, int orderId, string reasonCode);
        [OperationContract] List<Order> GetPickupOrdersByCustomer(string clientKey, int customerId, Order.Entities associatedEntities);
        [OperationContract] List<Order> GetPickupOrdersByCustomerUid(string clientKey, Guid customerUid, Order.Entities associatedEntities);
        [OperationContract] void PickupPackage(string clientKey, int orderId, List<int> packageIdList, DateTime pickupDate, string comment, int locationId);

        [OperationContract] Transaction CalculateTransactionDiscounts(string clientKey, Transaction transaction, List<string> coupons, List<int> excludedDiscountIds, out OrderInfo info, out List<ProblemReport> problems);
        [OperationContract] Transaction SubmitTransactionWithBalances(string clientKey, Transaction transaction, List<LoyaltyBalance> loyaltyBalances, bool localCustomer, bool queueExceptions, bool createNeededEntities, out List<ProblemReport> problems);
        [OperationContract] List<Transaction> GetAllTransactionsByCustomer(string clientKey, int customerId, Transaction.Entities associatedEntities);
        [OperationContract] List<Transaction> GetAllTransactionsByCustomerUid(string clientKey, Guid customerUid, Transaction.Entities associatedEntities);
        [OperationContract] TransactionReturn GetTransactionReturnFromExternalKey(string clientKey, int storeId, string externalId);

        [OperationContract] bool LoyaltyTenderCapture(string clientKey, int customerId, decimal amount, int order, int balance, out List<ProblemReport> problems);
        [OperationContract] bool LoyaltyTenderCaptureByUid(string clientKey, Guid customerUid, decimal amount, int order, int balance, out List<ProblemReport> problems);
        [OperationContract] bool LoyaltyTenderCredit(string clientKey, int customerId, decimal amount, int order, int balance, out List<ProblemReport> problems);
        [OperationContract] bool LoyaltyTenderCreditByUid(string clientKey, Guid customerUid, decimal amount, int order, int balance, out List<ProblemReport> problems);

        [OperationContract] decimal GiftCardBalance(string clientKey, string cardNumber, bool swiped, out List<ProblemReport> problems);
        [OperationContract] bool GiftCardActivate(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems);
        [OperationContract] bool GiftCardCharge(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems);
        [OperationContract] bool GiftCardCredit(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems);
    }
}
