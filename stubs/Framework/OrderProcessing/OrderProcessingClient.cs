// Stand-in for the maker's generated WCF client of the order-processing service (LorlaVel.VSFramework.OrderProcessing):
// a ClientBase over IOrderProcessing with the sync forms and the Task-based Async forms the connector calls.
// Mono's WCF client sends the sync form only, so each Async form runs the sync call on the thread pool;
// Close waits for Async calls still running, as a WCF channel's graceful close does.
using System;
using System.Collections.Generic;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Threading.Tasks;

namespace LorlaVel.VSFramework.OrderProcessing
{
    public partial class OrderProcessingClient : ClientBase<IOrderProcessing>, IOrderProcessing
    {
        /// <summary>
        /// Every task that Run starts stays in this list for the client's lifetime, and nothing
        /// removes finished ones, so Close waits on all of them; tasks that have already finished
        /// return at once. The list also serves as the lock that Run and Close share.
        /// </summary>
        private readonly List<Task> _pending = new List<Task>();

        public OrderProcessingClient(Binding binding, EndpointAddress remoteAddress)
            : base(binding, remoteAddress)
        {
        }

        /// <summary>Closes the client once the Async calls it started have finished.</summary>
        public new void Close()
        {
            // Close is declared with new, so this wait runs only when Close is called through an
            // OrderProcessingClient-typed reference; Dispose, and Close called through ClientBase
            // or ICommunicationObject, go straight to the base close and skip it.
            Task[] pending;
            // The tasks are copied under the lock and waited on outside it, so Run can keep
            // registering calls in the meantime; a task added after this copy is not waited for.
            lock (_pending) pending = _pending.ToArray();
            try
            {
                // ClientBase.Close limits a graceful close by the binding's CloseTimeout, but this
                // wait has no time limit, so one hung call keeps Close from returning.
                Task.WaitAll(pending);
            }
            catch (AggregateException)
            {
                // Each caller sees its own call's fault through its task.
            }
            // This is reached whether or not an awaited call faulted, because the
            // AggregateException is caught above.
            base.Close();
        }

        /// <summary>
        /// When the channel call throws, the returned task completes faulted, so the Async method
        /// never throws for a remote fault; the caller sees the fault only when it awaits the task.
        /// </summary>
        private Task<T> Run<T>(Func<T> call)
        {
            var task = Task.Run(call);
            lock (_pending) _pending.Add(task);
            return task;
        }

        /// <summary>
        /// This works like Run&lt;T&gt; for operations with no result, such as AddCustomerNote,
        /// DeleteShippingAddress and PickupPackage.
        /// </summary>
        private Task Run(Action call)
        {
            var task = Task.Run(call);
            lock (_pending) _pending.Add(task);
            return task;
        }

        /// <summary>
        /// The synchronous forms call Channel on the caller's thread and are not tracked in
        /// _pending, so Close does not wait for them.
        /// </summary>
        public DeviceRegistration RegisterDevice(string clientKey, string version, string registerNumber) => Channel.RegisterDevice(clientKey, version, registerNumber);
        public Client LoadClient(string clientKey, Client.Entities entities) => Channel.LoadClient(clientKey, entities);
        public Device GetCurrentDevice(string clientKey) => Channel.GetCurrentDevice(clientKey);
        public void GetCurrentDeviceInfo(string clientKey, out int tenantId, out int deviceProfileId, out int deviceId) => Channel.GetCurrentDeviceInfo(clientKey, out tenantId, out deviceProfileId, out deviceId);
        public List<Store> GetAllStores(string clientKey, Store.Entities associatedEntities) => Channel.GetAllStores(clientKey, associatedEntities);
        public Store LoadStore(string clientKey, int storeId, Store.Entities associatedEntities) => Channel.LoadStore(clientKey, storeId, associatedEntities);
        public int StoreIdFromBusinessKey(string clientKey, string storeCode) => Channel.StoreIdFromBusinessKey(clientKey, storeCode);
        public List<Location> GetPickupLocations(string clientKey, int storeId, Location.Entities entities) => Channel.GetPickupLocations(clientKey, storeId, entities);
        public List<Location> GetAllLocationsByStore(string clientKey, int storeId, Location.Entities associatedEntities, out int shippingDefaultId, out int pickupDefaultId) => Channel.GetAllLocationsByStore(clientKey, storeId, associatedEntities, out shippingDefaultId, out pickupDefaultId);
        public List<Country> GetAllCountries(string clientKey, Country.Entities associatedEntities) => Channel.GetAllCountries(clientKey, associatedEntities);
        public List<State> GetAllStates(string clientKey, State.Entities associatedEntities) => Channel.GetAllStates(clientKey, associatedEntities);
        public List<CityAndRegion> CustomerCityAndRegionFromPostalCode(string clientKey, string postalCode) => Channel.CustomerCityAndRegionFromPostalCode(clientKey, postalCode);
        public int ProductIdFromBusinessKey(string clientKey, string lookupCode) => Channel.ProductIdFromBusinessKey(clientKey, lookupCode);
        public StoreInventory LoadStoreInventory(string clientKey, int productId, bool allLocations, StoreInventory.Entities associatedEntities) => Channel.LoadStoreInventory(clientKey, productId, allLocations, associatedEntities);
        public Customer LoadCustomer(string clientKey, int id, Customer.Entities entities) => Channel.LoadCustomer(clientKey, id, entities);
        public Customer LoadCustomerFromUid(string clientKey, Guid uid, Customer.Entities entities) => Channel.LoadCustomerFromUid(clientKey, uid, entities);
        public Customer LoadCustomerFromAccountNumber(string clientKey, string accountNumber, Customer.Entities entities) => Channel.LoadCustomerFromAccountNumber(clientKey, accountNumber, entities);
        public List<Customer> GetAllCustomersByEmailAddress(string clientKey, string emailAddress, Customer.Entities entities) => Channel.GetAllCustomersByEmailAddress(clientKey, emailAddress, entities);
        public List<Customer> CustomerSearch(string clientKey, SearchRestriction restriction, int maxRows, Customer.Entities associatedEntities) => Channel.CustomerSearch(clientKey, restriction, maxRows, associatedEntities);
        public List<QuickSearchCustomer> QuickCustomerSearch(string clientKey, string searchCriteria, int maxRows) => Channel.QuickCustomerSearch(clientKey, searchCriteria, maxRows);
        public List<QuickSearchCustomer> QuickCustomerSearchExact(string clientKey, string searchCriteria, int maxRows) => Channel.QuickCustomerSearchExact(clientKey, searchCriteria, maxRows);
        public Customer SaveCustomer(string clientKey, Customer customer, bool queueExceptions, bool createNeededEntities, int options, out List<ProblemReport> problems) => Channel.SaveCustomer(clientKey, customer, queueExceptions, createNeededEntities, options, out problems);
        public Customer QuickSignup(string clientKey, Customer searchCustomer, string cashierCode, CustomerSignupPoints signupSource, Customer.Entities associatedEntities, List<int> groupsToJoin, out List<ProblemReport> problems) => Channel.QuickSignup(clientKey, searchCustomer, cashierCode, signupSource, associatedEntities, groupsToJoin, out problems);
        public bool CustomerAgeVerified(string clientKey, int customerId, Customer.AgeVerificationMethod method, string verifiedBy, DateTime? verificationDate, out List<ProblemReport> problems) => Channel.CustomerAgeVerified(clientKey, customerId, method, verifiedBy, verificationDate, out problems);
        public void AddCustomerNote(string clientKey, int customerId, CustomerNote note) => Channel.AddCustomerNote(clientKey, customerId, note);
        public List<ShippingAddress> GetAllShippingAddressesByCustomer(string clientKey, int customerId, ShippingAddress.Entities entities) => Channel.GetAllShippingAddressesByCustomer(clientKey, customerId, entities);
        public List<ShippingAddress> GetAllShippingAddressesByCustomerUid(string clientKey, Guid customerUid, ShippingAddress.Entities entities) => Channel.GetAllShippingAddressesByCustomerUid(clientKey, customerUid, entities);
        public ShippingAddress SaveShippingAddress(string clientKey, ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, int saveOptions, out List<ProblemReport> problems) => Channel.SaveShippingAddress(clientKey, shippingAddress, queueExceptions, createEntities, saveOptions, out problems);
        public void DeleteShippingAddress(string clientKey, int id) => Channel.DeleteShippingAddress(clientKey, id);
        public bool MakeShippingAddressPrimary(string clientKey, int addressId) => Channel.MakeShippingAddressPrimary(clientKey, addressId);
        public List<ShippingOptions> GetShippingPricesByLocation(string clientKey, int customerId, List<OrderPackage> packages, List<OrderLine> lines, bool webOrder, bool shipToLocation) => Channel.GetShippingPricesByLocation(clientKey, customerId, packages, lines, webOrder, shipToLocation);
        public List<PaymentMethod> GetStorePaymentMethodsByCustomer(string clientKey, int storeId, int customerId, PaymentMethod.Entities entities) => Channel.GetStorePaymentMethodsByCustomer(clientKey, storeId, customerId, entities);
        public PaymentMethod SavePaymentMethod(string clientKey, int storeId, PaymentMethod method, bool queueExceptions, bool createEntities, out List<ProblemReport> problems) => Channel.SavePaymentMethod(clientKey, storeId, method, queueExceptions, createEntities, out problems);
        public List<Club> GetAllClubs(string clientKey, Club.Entities entities) => Channel.GetAllClubs(clientKey, entities);
        public ClubMembership SaveClubMembership(string clientKey, ClubMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems) => Channel.SaveClubMembership(clientKey, membership, queueExceptions, createEntities, out problems);
        public List<Event> GetAllEvents(string clientKey, Event.Entities entities) => Channel.GetAllEvents(clientKey, entities);
        public EventMembership SaveEventMembership(string clientKey, EventMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems) => Channel.SaveEventMembership(clientKey, membership, queueExceptions, createEntities, out problems);
        public List<SubscriberGroup> GetAllSubscriberGroups(string clientKey, SubscriberGroup.Entities entities) => Channel.GetAllSubscriberGroups(clientKey, entities);
        public List<SubscriberGroup> GetAvailableStoreSubscriberGroups(string clientKey, CustomerSignupPoints points, SubscriberGroup.Entities entities) => Channel.GetAvailableStoreSubscriberGroups(clientKey, points, entities);
        public List<SubscriberGroupMembership> GetAllSubscriberGroupMembershipsByCustomer(string clientKey, int id, SubscriberGroupMembership.Entities entities) => Channel.GetAllSubscriberGroupMembershipsByCustomer(clientKey, id, entities);
        public SubscriberGroupMembership SaveSubscriberGroupMembership(string clientKey, SubscriberGroupMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems) => Channel.SaveSubscriberGroupMembership(clientKey, membership, queueExceptions, createEntities, out problems);
        public void DeleteSubscriberGroupMembership(string clientKey, int id) => Channel.DeleteSubscriberGroupMembership(clientKey, id);
        public List<AlertNotification> GetActiveAlertNotifications(string clientKey, int customerId) => Channel.GetActiveAlertNotifications(clientKey, customerId);
        public bool AcknowledgeAlertNotification(string clientKey, int notificationId, string externalUser, DateTime utcNow, out List<ProblemReport> problems) => Channel.AcknowledgeAlertNotification(clientKey, notificationId, externalUser, utcNow, out problems);
        public List<Coupon> GetAllActiveCouponsByChannel(string clientKey, Order.Channels channels, Coupon.Entities associatedEntities) => Channel.GetAllActiveCouponsByChannel(clientKey, channels, associatedEntities);
        public List<CustomerCoupon> GetCouponsByCustomerUid(string clientKey, Guid customerUid, Coupon.Entities associatedEntities) => Channel.GetCouponsByCustomerUid(clientKey, customerUid, associatedEntities);
        public Coupon LoadCouponFromBusinessKey(string clientKey, string couponCode, Coupon.Entities associatedEntities) => Channel.LoadCouponFromBusinessKey(clientKey, couponCode, associatedEntities);
        public bool RedeemCoupon(string clientKey, int id, int customerId, int quantity) => Channel.RedeemCoupon(clientKey, id, customerId, quantity);
        public bool MarkCustomerCouponUsed(string clientKey, int id) => Channel.MarkCustomerCouponUsed(clientKey, id);
        public List<DiscountRule> GetStoreDiscountRulesByCustomerUid(string clientKey, Guid customerUid, Order.Channels channelFilter, DiscountRule.Entities associatedEntities) => Channel.GetStoreDiscountRulesByCustomerUid(clientKey, customerUid, channelFilter, associatedEntities);
        public bool RedeemDiscount(string clientKey, int id, int customerId, int quantity) => Channel.RedeemDiscount(clientKey, id, customerId, quantity);
        public CustomerDiscounts FindSuggestedDiscountsByAccountInfo(string clientKey, string accountInfo, decimal amount, decimal quantity, Customer.Entities associatedEntities) => Channel.FindSuggestedDiscountsByAccountInfo(clientKey, accountInfo, amount, quantity, associatedEntities);
        public List<FrequentBuyerProgramBalance> GetFrequentBuyerProgramBalances(string clientKey, int customerId) => Channel.GetFrequentBuyerProgramBalances(clientKey, customerId);
        public List<FrequentBuyerProgramBalance> GetFrequentBuyerProgramBalancesByCustomerUid(string clientKey, Guid customerUid) => Channel.GetFrequentBuyerProgramBalancesByCustomerUid(clientKey, customerUid);
        public List<FrequentBuyerProductBalance> GetFrequentBuyerProductBalances(string clientKey, int customerId, int programId) => Channel.GetFrequentBuyerProductBalances(clientKey, customerId, programId);
        public List<QuantityLimit> GetCustomerQuantityLimits(string clientKey, int customerId, List<string> codesList) => Channel.GetCustomerQuantityLimits(clientKey, customerId, codesList);
        public List<VisitType> GetActiveVisitTypes(string clientKey, VisitType.Entities associatedEntities, CustomerSignupPoints signupPoints, out string defaultTypeCode) => Channel.GetActiveVisitTypes(clientKey, associatedEntities, signupPoints, out defaultTypeCode);
        public VisitTransaction RecordVisitTransactionByAccountInfo(string clientKey, string accountInfo, string visitTypeCode, CustomerSignupPoints signupSource, string externalId, string externalUser, int quantity, Customer.Entities associatedEntities, out Customer customer, out List<ProblemReport> problems) => Channel.RecordVisitTransactionByAccountInfo(clientKey, accountInfo, visitTypeCode, signupSource, externalId, externalUser, quantity, associatedEntities, out customer, out problems);
        public List<VisitTransaction> GetVisitTransactionsByCustomer(string clientKey, int customerId, VisitTransaction.Entities associatedEntities) => Channel.GetVisitTransactionsByCustomer(clientKey, customerId, associatedEntities);
        public List<VisitTransaction> GetVisitTransactionsByCustomerUid(string clientKey, Guid customerUid, VisitTransaction.Entities associatedEntities) => Channel.GetVisitTransactionsByCustomerUid(clientKey, customerUid, associatedEntities);
        public Order CalculateOrder(string clientKey, Order order, List<string> coupons, List<int> excludedDiscountIds, int? options, out OrderInfo info, out List<ProblemReport> problems) => Channel.CalculateOrder(clientKey, order, coupons, excludedDiscountIds, options, out info, out problems);
        public Order SubmitOrderWithInfo(string clientKey, Order order, OrderInfo info, bool queueExceptions, bool createNeededEntities, out List<ProblemReport> problems) => Channel.SubmitOrderWithInfo(clientKey, order, info, queueExceptions, createNeededEntities, out problems);
        public Order LoadOrder(string clientKey, int orderId, Order.Entities entities) => Channel.LoadOrder(clientKey, orderId, entities);
        public bool ProcessOrder(string clientKey, int id, out List<ProblemReport> problems) => Channel.ProcessOrder(clientKey, id, out problems);
        public bool CancelOrder(string clientKey, int orderId, string reasonCode) => Channel.CancelOrder(clientKey, orderId, reasonCode);
        public List<Order> GetPickupOrdersByCustomer(string clientKey, int customerId, Order.Entities associatedEntities) => Channel.GetPickupOrdersByCustomer(clientKey, customerId, associatedEntities);
        public List<Order> GetPickupOrdersByCustomerUid(string clientKey, Guid customerUid, Order.Entities associatedEntities) => Channel.GetPickupOrdersByCustomerUid(clientKey, customerUid, associatedEntities);
        public void PickupPackage(string clientKey, int orderId, List<int> packageIdList, DateTime pickupDate, string comment, int locationId) => Channel.PickupPackage(clientKey, orderId, packageIdList, pickupDate, comment, locationId);
        public Transaction CalculateTransactionDiscounts(string clientKey, Transaction transaction, List<string> coupons, List<int> excludedDiscountIds, out OrderInfo info, out List<ProblemReport> problems) => Channel.CalculateTransactionDiscounts(clientKey, transaction, coupons, excludedDiscountIds, out info, out problems);
        public Transaction SubmitTransactionWithBalances(string clientKey, Transaction transaction, List<LoyaltyBalance> loyaltyBalances, bool localCustomer, bool queueExceptions, bool createNeededEntities, out List<ProblemReport> problems) => Channel.SubmitTransactionWithBalances(clientKey, transaction, loyaltyBalances, localCustomer, queueExceptions, createNeededEntities, out problems);
        public List<Transaction> GetAllTransactionsByCustomer(string clientKey, int customerId, Transaction.Entities associatedEntities) => Channel.GetAllTransactionsByCustomer(clientKey, customerId, associatedEntities);
        public List<Transaction> GetAllTransactionsByCustomerUid(string clientKey, Guid customerUid, Transaction.Entities associatedEntities) => Channel.GetAllTransactionsByCustomerUid(clientKey, customerUid, associatedEntities);
        public TransactionReturn GetTransactionReturnFromExternalKey(string clientKey, int storeId, string externalId) => Channel.GetTransactionReturnFromExternalKey(clientKey, storeId, externalId);
        public bool LoyaltyTenderCapture(string clientKey, int customerId, decimal amount, int order, int balance, out List<ProblemReport> problems) => Channel.LoyaltyTenderCapture(clientKey, customerId, amount, order, balance, out problems);
        public bool LoyaltyTenderCaptureByUid(string clientKey, Guid customerUid, decimal amount, int order, int balance, out List<ProblemReport> problems) => Channel.LoyaltyTenderCaptureByUid(clientKey, customerUid, amount, order, balance, out problems);
        public bool LoyaltyTenderCredit(string clientKey, int customerId, decimal amount, int order, int balance, out List<ProblemReport> problems) => Channel.LoyaltyTenderCredit(clientKey, customerId, amount, order, balance, out problems);
        public bool LoyaltyTenderCreditByUid(string clientKey, Guid customerUid, decimal amount, int order, int balance, out List<ProblemReport> problems) => Channel.LoyaltyTenderCreditByUid(clientKey, customerUid, amount, order, balance, out problems);
        public decimal GiftCardBalance(string clientKey, string cardNumber, bool swiped, out List<ProblemReport> problems) => Channel.GiftCardBalance(clientKey, cardNumber, swiped, out problems);
        public bool GiftCardActivate(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems) => Channel.GiftCardActivate(clientKey, customerId, cardNumber, swiped, orderId, amount, out balance, out problems);
        public bool GiftCardCharge(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems) => Channel.GiftCardCharge(clientKey, customerId, cardNumber, swiped, orderId, amount, out balance, out problems);
        public bool GiftCardCredit(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems) => Channel.GiftCardCredit(clientKey, customerId, cardNumber, swiped, orderId, amount, out balance, out problems);

        /// <summary>
        /// Each lambda captures the arguments themselves, so a list or entity passed in is read on
        /// the pool thread when the call actually runs; changing it before then changes what is
        /// sent.
        /// </summary>
        public Task<DeviceRegistration> RegisterDeviceAsync(string clientKey, string version, string registerNumber) => Run(() => Channel.RegisterDevice(clientKey, version, registerNumber));
        public Task<Client> LoadClientAsync(string clientKey, Client.Entities entities) => Run(() => Channel.LoadClient(clientKey, entities));
        public Task<Device> GetCurrentDeviceAsync(string clientKey) => Run(() => Channel.GetCurrentDevice(clientKey));
        public Task<List<Store>> GetAllStoresAsync(string clientKey, Store.Entities associatedEntities) => Run(() => Channel.GetAllStores(clientKey, associatedEntities));
        public Task<Store> LoadStoreAsync(string clientKey, int storeId, Store.Entities associatedEntities) => Run(() => Channel.LoadStore(clientKey, storeId, associatedEntities));
        public Task<int> StoreIdFromBusinessKeyAsync(string clientKey, string storeCode) => Run(() => Channel.StoreIdFromBusinessKey(clientKey, storeCode));
        public Task<List<Location>> GetPickupLocationsAsync(string clientKey, int storeId, Location.Entities entities) => Run(() => Channel.GetPickupLocations(clientKey, storeId, entities));
        public Task<List<Country>> GetAllCountriesAsync(string clientKey, Country.Entities associatedEntities) => Run(() => Channel.GetAllCountries(clientKey, associatedEntities));
        public Task<List<State>> GetAllStatesAsync(string clientKey, State.Entities associatedEntities) => Run(() => Channel.GetAllStates(clientKey, associatedEntities));
        public Task<List<CityAndRegion>> CustomerCityAndRegionFromPostalCodeAsync(string clientKey, string postalCode) => Run(() => Channel.CustomerCityAndRegionFromPostalCode(clientKey, postalCode));
        public Task<int> ProductIdFromBusinessKeyAsync(string clientKey, string lookupCode) => Run(() => Channel.ProductIdFromBusinessKey(clientKey, lookupCode));
        public Task<StoreInventory> LoadStoreInventoryAsync(string clientKey, int productId, bool allLocations, StoreInventory.Entities associatedEntities) => Run(() => Channel.LoadStoreInventory(clientKey, productId, allLocations, associatedEntities));
        public Task<Customer> LoadCustomerAsync(string clientKey, int id, Customer.Entities entities) => Run(() => Channel.LoadCustomer(clientKey, id, entities));
        public Task<Customer> LoadCustomerFromUidAsync(string clientKey, Guid uid, Customer.Entities entities) => Run(() => Channel.LoadCustomerFromUid(clientKey, uid, entities));
        public Task<Customer> LoadCustomerFromAccountNumberAsync(string clientKey, string accountNumber, Customer.Entities entities) => Run(() => Channel.LoadCustomerFromAccountNumber(clientKey, accountNumber, entities));
        public Task<List<Customer>> GetAllCustomersByEmailAddressAsync(string clientKey, string emailAddress, Customer.Entities entities) => Run(() => Channel.GetAllCustomersByEmailAddress(clientKey, emailAddress, entities));
        public Task<List<Customer>> CustomerSearchAsync(string clientKey, SearchRestriction restriction, int maxRows, Customer.Entities associatedEntities) => Run(() => Channel.CustomerSearch(clientKey, restriction, maxRows, associatedEntities));
        public Task<List<QuickSearchCustomer>> QuickCustomerSearchAsync(string clientKey, string searchCriteria, int maxRows) => Run(() => Channel.QuickCustomerSearch(clientKey, searchCriteria, maxRows));
        public Task<List<QuickSearchCustomer>> QuickCustomerSearchExactAsync(string clientKey, string searchCriteria, int maxRows) => Run(() => Channel.QuickCustomerSearchExact(clientKey, searchCriteria, maxRows));
        public Task AddCustomerNoteAsync(string clientKey, int customerId, CustomerNote note) => Run(() => Channel.AddCustomerNote(clientKey, customerId, note));
        public Task<List<ShippingAddress>> GetAllShippingAddressesByCustomerAsync(string clientKey, int customerId, ShippingAddress.Entities entities) => Run(() => Channel.GetAllShippingAddressesByCustomer(clientKey, customerId, entities));
        public Task<List<ShippingAddress>> GetAllShippingAddressesByCustomerUidAsync(string clientKey, Guid customerUid, ShippingAddress.Entities entities) => Run(() => Channel.GetAllShippingAddressesByCustomerUid(clientKey, customerUid, entities));
        public Task DeleteShippingAddressAsync(string clientKey, int id) => Run(() => Channel.DeleteShippingAddress(clientKey, id));
        public Task<bool> MakeShippingAddressPrimaryAsync(string clientKey, int addressId) => Run(() => Channel.MakeShippingAddressPrimary(clientKey, addressId));
        public Task<List<ShippingOptions>> GetShippingPricesByLocationAsync(string clientKey, int customerId, List<OrderPackage> packages, List<OrderLine> lines, bool webOrder, bool shipToLocation) => Run(() => Channel.GetShippingPricesByLocation(clientKey, customerId, packages, lines, webOrder, shipToLocation));
        public Task<List<PaymentMethod>> GetStorePaymentMethodsByCustomerAsync(string clientKey, int storeId, int customerId, PaymentMethod.Entities entities) => Run(() => Channel.GetStorePaymentMethodsByCustomer(clientKey, storeId, customerId, entities));
        public Task<List<Club>> GetAllClubsAsync(string clientKey, Club.Entities entities) => Run(() => Channel.GetAllClubs(clientKey, entities));
        public Task<List<Event>> GetAllEventsAsync(string clientKey, Event.Entities entities) => Run(() => Channel.GetAllEvents(clientKey, entities));
        public Task<List<SubscriberGroup>> GetAllSubscriberGroupsAsync(string clientKey, SubscriberGroup.Entities entities) => Run(() => Channel.GetAllSubscriberGroups(clientKey, entities));
        public Task<List<SubscriberGroup>> GetAvailableStoreSubscriberGroupsAsync(string clientKey, CustomerSignupPoints points, SubscriberGroup.Entities entities) => Run(() => Channel.GetAvailableStoreSubscriberGroups(clientKey, points, entities));
        public Task<List<SubscriberGroupMembership>> GetAllSubscriberGroupMembershipsByCustomerAsync(string clientKey, int id, SubscriberGroupMembership.Entities entities) => Run(() => Channel.GetAllSubscriberGroupMembershipsByCustomer(clientKey, id, entities));
        public Task DeleteSubscriberGroupMembershipAsync(string clientKey, int id) => Run(() => Channel.DeleteSubscriberGroupMembership(clientKey, id));
        public Task<List<AlertNotification>> GetActiveAlertNotificationsAsync(string clientKey, int customerId) => Run(() => Channel.GetActiveAlertNotifications(clientKey, customerId));
        public Task<List<Coupon>> GetAllActiveCouponsByChannelAsync(string clientKey, Order.Channels channels, Coupon.Entities associatedEntities) => Run(() => Channel.GetAllActiveCouponsByChannel(clientKey, channels, associatedEntities));
        public Task<List<CustomerCoupon>> GetCouponsByCustomerUidAsync(string clientKey, Guid customerUid, Coupon.Entities associatedEntities) => Run(() => Channel.GetCouponsByCustomerUid(clientKey, customerUid, associatedEntities));
        public Task<Coupon> LoadCouponFromBusinessKeyAsync(string clientKey, string couponCode, Coupon.Entities associatedEntities) => Run(() => Channel.LoadCouponFromBusinessKey(clientKey, couponCode, associatedEntities));
        public Task<bool> RedeemCouponAsync(string clientKey, int id, int customerId, int quantity) => Run(() => Channel.RedeemCoupon(clientKey, id, customerId, quantity));
        public Task<bool> MarkCustomerCouponUsedAsync(string clientKey, int id) => Run(() => Channel.MarkCustomerCouponUsed(clientKey, id));
        public Task<List<DiscountRule>> GetStoreDiscountRulesByCustomerUidAsync(string clientKey, Guid customerUid, Order.Channels channelFilter, DiscountRule.Entities associatedEntities) => Run(() => Channel.GetStoreDiscountRulesByCustomerUid(clientKey, customerUid, channelFilter, associatedEntities));
        public Task<bool> RedeemDiscountAsync(string clientKey, int id, int customerId, int quantity) => Run(() => Channel.RedeemDiscount(clientKey, id, customerId, quantity));
        public Task<CustomerDiscounts> FindSuggestedDiscountsByAccountInfoAsync(string clientKey, string accountInfo, decimal amount, decimal quantity, Customer.Entities associatedEntities) => Run(() => Channel.FindSuggestedDiscountsByAccountInfo(clientKey, accountInfo, amount, quantity, associatedEntities));
        public Task<List<FrequentBuyerProgramBalance>> GetFrequentBuyerProgramBalancesAsync(string clientKey, int customerId) => Run(() => Channel.GetFrequentBuyerProgramBalances(clientKey, customerId));
        public Task<List<FrequentBuyerProgramBalance>> GetFrequentBuyerProgramBalancesByCustomerUidAsync(string clientKey, Guid customerUid) => Run(() => Channel.GetFrequentBuyerProgramBalancesByCustomerUid(clientKey, customerUid));
        public Task<List<FrequentBuyerProductBalance>> GetFrequentBuyerProductBalancesAsync(string clientKey, int customerId, int programId) => Run(() => Channel.GetFrequentBuyerProductBalances(clientKey, customerId, programId));
        public Task<List<QuantityLimit>> GetCustomerQuantityLimitsAsync(string clientKey, int customerId, List<string> codesList) => Run(() => Channel.GetCustomerQuantityLimits(clientKey, customerId, codesList));
        public Task<List<VisitTransaction>> GetVisitTransactionsByCustomerAsync(string clientKey, int customerId, VisitTransaction.Entities associatedEntities) => Run(() => Channel.GetVisitTransactionsByCustomer(clientKey, customerId, associatedEntities));
        public Task<List<VisitTransaction>> GetVisitTransactionsByCustomerUidAsync(string clientKey, Guid customerUid, VisitTransaction.Entities associatedEntities) => Run(() => Channel.GetVisitTransactionsByCustomerUid(clientKey, customerUid, associatedEntities));
        public Task<Order> LoadOrderAsync(string clientKey, int orderId, Order.Entities entities) => Run(() => Channel.LoadOrder(clientKey, orderId, entities));
        public Task<bool> CancelOrderAsync(string clientKey, int orderId, string reasonCode) => Run(() => Channel.CancelOrder(clientKey, orderId, reasonCode));
        public Task<List<Order>> GetPickupOrdersByCustomerAsync(string clientKey, int customerId, Order.Entities associatedEntities) => Run(() => Channel.GetPickupOrdersByCustomer(clientKey, customerId, associatedEntities));
        public Task<List<Order>> GetPickupOrdersByCustomerUidAsync(string clientKey, Guid customerUid, Order.Entities associatedEntities) => Run(() => Channel.GetPickupOrdersByCustomerUid(clientKey, customerUid, associatedEntities));
        public Task PickupPackageAsync(string clientKey, int orderId, List<int> packageIdList, DateTime pickupDate, string comment, int locationId) => Run(() => Channel.PickupPackage(clientKey, orderId, packageIdList, pickupDate, comment, locationId));
        public Task<List<Transaction>> GetAllTransactionsByCustomerAsync(string clientKey, int customerId, Transaction.Entities associatedEntities) => Run(() => Channel.GetAllTransactionsByCustomer(clientKey, customerId, associatedEntities));
        public Task<List<Transaction>> GetAllTransactionsByCustomerUidAsync(string clientKey, Guid customerUid, Transaction.Entities associatedEntities) => Run(() => Channel.GetAllTransactionsByCustomerUid(clientKey, customerUid, associatedEntities));
        public Task<TransactionReturn> GetTransactionReturnFromExternalKeyAsync(string clientKey, int storeId, string externalId) => Run(() => Channel.GetTransactionReturnFromExternalKey(clientKey, storeId, externalId));

        /// <summary>
        /// The out arguments write straight into the fields of the new response, so one object
        /// carries both the result and the out values; if the call throws, the response is dropped
        /// and the task faults instead.
        /// </summary>
        public Task<AcknowledgeAlertNotificationResponse> AcknowledgeAlertNotificationAsync(AcknowledgeAlertNotificationRequest request) => Run(() =>
        {
            var response = new AcknowledgeAlertNotificationResponse();
            response.AcknowledgeAlertNotificationResult = Channel.AcknowledgeAlertNotification(request.clientKey, request.notificationId, request.externalUser, request.utcNow, out response.problems);
            return response;
        });

        public Task<CalculateOrderResponse> CalculateOrderAsync(CalculateOrderRequest request) => Run(() =>
        {
            var response = new CalculateOrderResponse();
            response.CalculateOrderResult = Channel.CalculateOrder(request.clientKey, request.order, request.coupons, request.excludedDiscountIds, request.options, out response.info, out response.problems);
            return response;
        });

        public Task<CalculateTransactionDiscountsResponse> CalculateTransactionDiscountsAsync(CalculateTransactionDiscountsRequest request) => Run(() =>
        {
            var response = new CalculateTransactionDiscountsResponse();
            response.CalculateTransactionDiscountsResult = Channel.CalculateTransactionDiscounts(request.clientKey, request.transaction, request.coupons, request.excludedDiscountIds, out response.info, out response.problems);
            return response;
        });

        public Task<GetActiveVisitTypesResponse> GetActiveVisitTypesAsync(GetActiveVisitTypesRequest request) => Run(() =>
        {
            var response = new GetActiveVisitTypesResponse();
            // defaultTypeCode is the only out value of this operation, which is why this response
            // has no problems field.
            response.GetActiveVisitTypesResult = Channel.GetActiveVisitTypes(request.clientKey, request.associatedEntities, request.signupPoints, out response.defaultTypeCode);
            return response;
        });

        public Task<GiftCardBalanceResponse> GiftCardBalanceAsync(GiftCardBalanceRequest request) => Run(() =>
        {
            var response = new GiftCardBalanceResponse();
            response.GiftCardBalanceResult = Channel.GiftCardBalance(request.clientKey, request.cardNumber, request.swiped, out response.problems);
            return response;
        });

        /// <summary>
        /// The gift-card activate, charge and credit forms read the same six GiftCardRequest
        /// fields, so only the Async method called decides which operation runs; the resulting
        /// balance comes back in the response beside problems.
        /// </summary>
        public Task<GiftCardActivateResponse> GiftCardActivateAsync(GiftCardActivateRequest request) => Run(() =>
        {
            var response = new GiftCardActivateResponse();
            response.GiftCardActivateResult = Channel.GiftCardActivate(request.clientKey, request.customerId, request.cardNumber, request.swiped, request.orderId, request.amount, out response.balance, out response.problems);
            return response;
        });

        public Task<GiftCardChargeResponse> GiftCardChargeAsync(GiftCardChargeRequest request) => Run(() =>
        {
            var response = new GiftCardChargeResponse();
            response.GiftCardChargeResult = Channel.GiftCardCharge(request.clientKey, request.customerId, request.cardNumber, request.swiped, request.orderId, request.amount, out response.balance, out response.problems);
            return response;
        });

        public Task<GiftCardCreditResponse> GiftCardCreditAsync(GiftCardCreditRequest request) => Run(() =>
        {
            var response = new GiftCardCreditResponse();
            response.GiftCardCreditResult = Channel.GiftCardCredit(request.clientKey, request.customerId, request.cardNumber, request.swiped, request.orderId, request.amount, out response.balance, out response.problems);
            return response;
        });

        public Task<LoyaltyTenderCaptureByUidResponse> LoyaltyTenderCaptureByUidAsync(LoyaltyTenderCaptureByUidRequest request) => Run(() =>
        {
            var response = new LoyaltyTenderCaptureByUidResponse();
            response.LoyaltyTenderCaptureByUidResult = Channel.LoyaltyTenderCaptureByUid(request.clientKey, request.customerUid, request.amount, request.order, request.balance, out response.problems);
            return response;
        });

        public Task<LoyaltyTenderCreditByUidResponse> LoyaltyTenderCreditByUidAsync(LoyaltyTenderCreditByUidRequest request) => Run(() =>
        {
            var response = new LoyaltyTenderCreditByUidResponse();
            response.LoyaltyTenderCreditByUidResult = Channel.LoyaltyTenderCreditByUid(request.clientKey, request.customerUid, request.amount, request.order, request.balance, out response.problems);
            return response;
        });

        public Task<ProcessOrderResponse> ProcessOrderAsync(ProcessOrderRequest request) => Run(() =>
        {
            var response = new ProcessOrderResponse();
            response.ProcessOrderResult = Channel.ProcessOrder(request.clientKey, request.id, out response.problems);
            return response;
        });

        public Task<QuickSignupResponse> QuickSignupAsync(QuickSignupRequest request) => Run(() =>
        {
            var response = new QuickSignupResponse();
            response.QuickSignupResult = Channel.QuickSignup(request.clientKey, request.searchCustomer, request.cashierCode, request.signupSource, request.associatedEntities, request.groupsToJoin, out response.problems);
            return response;
        });

        public Task<RecordVisitTransactionByAccountInfoResponse> RecordVisitTransactionByAccountInfoAsync(RecordVisitTransactionByAccountInfoRequest request) => Run(() =>
        {
            var response = new RecordVisitTransactionByAccountInfoResponse();
            // Both the visit transaction and the customer come back: customer is an out argument
            // written into the response beside problems.
            response.RecordVisitTransactionByAccountInfoResult = Channel.RecordVisitTransactionByAccountInfo(request.clientKey, request.accountInfo, request.visitTypeCode, request.signupSource,
                request.externalId, request.externalUser, request.quantity, request.associatedEntities, out response.customer, out response.problems);
            return response;
        });

        public Task<SaveClubMembershipResponse> SaveClubMembershipAsync(SaveClubMembershipRequest request) => Run(() =>
        {
            var response = new SaveClubMembershipResponse();
            response.SaveClubMembershipResult = Channel.SaveClubMembership(request.clientKey, request.membership, request.queueExceptions, request.createEntities, out response.problems);
            return response;
        });

        public Task<SaveCustomerResponse> SaveCustomerAsync(SaveCustomerRequest request) => Run(() =>
        {
            var response = new SaveCustomerResponse();
            response.SaveCustomerResult = Channel.SaveCustomer(request.clientKey, request.customer, request.queueExceptions, request.createNeededEntities, request.options, out response.problems);
            return response;
        });

        public Task<SaveEventMembershipResponse> SaveEventMembershipAsync(SaveEventMembershipRequest request) => Run(() =>
        {
            var response = new SaveEventMembershipResponse();
            response.SaveEventMembershipResult = Channel.SaveEventMembership(request.clientKey, request.membership, request.queueExceptions, request.createEntities, out response.problems);
            return response;
        });

        public Task<SavePaymentMethodResponse> SavePaymentMethodAsync(SavePaymentMethodRequest request) => Run(() =>
        {
            var response = new SavePaymentMethodResponse();
            response.SavePaymentMethodResult = Channel.SavePaymentMethod(request.clientKey, request.storeId, request.method, request.queueExceptions, request.createEntities, out response.problems);
            return response;
        });

        public Task<SaveShippingAddressResponse> SaveShippingAddressAsync(SaveShippingAddressRequest request) => Run(() =>
        {
            var response = new SaveShippingAddressResponse();
            response.SaveShippingAddressResult = Channel.SaveShippingAddress(request.clientKey, request.shippingAddress, request.queueExceptions, request.createEntities, request.saveOptions, out response.problems);
            return response;
        });

        public Task<SaveSubscriberGroupMembershipResponse> SaveSubscriberGroupMembershipAsync(SaveSubscriberGroupMembershipRequest request) => Run(() =>
        {
            var response = new SaveSubscriberGroupMembershipResponse();
            response.SaveSubscriberGroupMembershipResult = Channel.SaveSubscriberGroupMembership(request.clientKey, request.membership, request.queueExceptions, request.createEntities, out response.problems);
            return response;
        });
    }
}
