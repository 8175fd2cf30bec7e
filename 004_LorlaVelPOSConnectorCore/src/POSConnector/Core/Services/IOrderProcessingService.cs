using LorlaVel.VSFramework.OrderProcessing;
using System;
using System.Collections.Generic;
using System.ServiceModel;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace POSConnector.Core.Services
{
    /// <summary>
    /// Contract between the checkout and the hosted loyalty and ordering service. Most operations
    /// come as a blocking call paired with an Async overload that takes a CancellationToken; the
    /// blocking forms hold the calling thread until the host answers, so a Windows Forms UI thread
    /// should prefer the Async form where one exists.
    /// </summary>
    public interface IOrderProcessingService
    {

        /// <summary>
        /// Registers the device for the specified version and register number and associates the device with the counted cash and pos entries.
        /// </summary>
        Task<DeviceRegistration> RegisterDeviceAsync(string version, string registerNumber, CancellationToken token);

        /// <summary>
        /// Returns the client information directly from the host. This method may take some time due to hitting the web service.
        /// </summary>
        Client GetClient(Client.Entities entities);
        /// <summary>
        /// Cancellable form of GetClient. Cancelling the token abandons the wait; the shown
        /// contract does not say whether the host has already acted on the request.
        /// </summary>
        Task<Client> GetClientAsync(Client.Entities entities, CancellationToken token);

        /// <summary>
        /// Returns the clubs for the client directly from the host, The first Club will contain the base information.  This method may take some time due to hitting the web service.
        /// </summary>
        List<Club> GetAllClubs(Club.Entities entities);
        /// <summary>
        /// Cancellable form of GetAllClubs. The same ordering rule applies: the first element
        /// carries the base information, so callers that index element 0 must not reorder or filter
        /// the list first.
        /// </summary>
        Task<List<Club>> GetAllClubsAsync(Club.Entities entities, CancellationToken token);

        /// <summary>
        /// Returns all the pick up locations for the specified store id.
        /// </summary>
        /// <param name="storeId">The unique identifier of the store</param>
        /// <returns>Returns a list of pick up locations.</returns>
        List<Location> GetPickupLocations(int storeId, Location.Entities entities);
        /// <summary>
        /// Cancellable form of GetPickupLocations for the same store id and entity selection.
        /// </summary>
        Task<List<Location>> GetPickupLocationsAsync(int storeId, Location.Entities entities, CancellationToken token);

        /// <summary>
        /// Returns all the shipping addresses, all the addresses that the customer has saved in their account will be returned when using this method.
        /// </summary>
        /// <param name="customerId">The unique identifier of the customer</param>
        /// <returns>Returns a list of shipping addresses</returns>
        List<ShippingAddress> GetAllShippingAddressesByCustomerId(int customerId, ShippingAddress.Entities entities);
        /// <summary>
        /// Cancellable form of the lookup by integer customer id. The overload that follows takes
        /// the customer Guid, and callers must pass whichever identifier they actually hold.
        /// </summary>
        Task<List<ShippingAddress>> GetAllShippingAddressesByCustomerIdAsync(int customerId, ShippingAddress.Entities entities, CancellationToken token);

        /// <summary>
        /// Returns all the shipping addresses, all the addresses that the customer has saved in their account will be returned when using this method.
        /// </summary>
        /// <param name="customerUid">The unique identifier of the customer</param>
        /// <returns>Returns a list of shipping addresses</returns>
        List<ShippingAddress> GetAllShippingAddressesByCustomerUid(Guid customerUid, ShippingAddress.Entities entities);
        /// <summary>
        /// Guid-keyed twin of the id lookup. Passing Guid.Empty names no real customer, so callers
        /// should resolve the Uid before calling.
        /// </summary>
        Task<List<ShippingAddress>> GetAllShippingAddressesByCustomerUidAsync(Guid customerUid, ShippingAddress.Entities entities, CancellationToken token);

        /// <summary>
        /// Returns all the subscriber groups associated with the signup source and that the customer is not already included in.
        /// </summary>
        List<SubscriberGroup> GetAvailableStoreSubscriberGroups(CustomerSignupPoints points, SubscriberGroup.Entities entities);
        /// <summary>
        /// Cancellable form of GetAvailableStoreSubscriberGroups. The result is filtered by both
        /// the signup source and the customer's existing memberships, so the same customer can get
        /// different lists from different signup points.
        /// </summary>
        Task<List<SubscriberGroup>> GetAvailableStoreSubscriberGroupsAsync(CustomerSignupPoints points, SubscriberGroup.Entities entities, CancellationToken token);

        /// <summary>
        /// Saves the customer information and returns the customer with the id filled in.
        /// </summary>
        /// <param name="customer">The customer information to store</param>
        /// <returns>The customer with the Id populated</returns>
        /// <remarks>If the the given email address already exists in the Frequent Buyer Plus system, an exception will occur even though the customer did not already exist in the Frequent Buyer Plus database. To workaround this, check that <c>Customer.Uid.Equals(Guid.Empty)</c> holds true before saving, preferably with known-valid email addresses.</remarks>
        ValueOrProblems<Customer> SaveCustomer(Customer customer, bool queueExceptions, bool createNeededEntities, int options);
        /// <summary>
        /// Cancellable form of SaveCustomer. The problems side of the ValueOrProblems result should
        /// be checked before the returned customer and its id are used. The email caveat in the
        /// remarks above applies here too.
        /// </summary>
        Task<ValueOrProblems<Customer>> SaveCustomerAsync(Customer customer, bool queueExceptions, bool createNeededEntities, int options, CancellationToken token);

        /// <summary>
        /// Locates the customer based on the id
        /// </summary>
        /// <param name="id">The id of the customer to locate</param>
        /// <param name="entities">Indicates the associated entities that should load along with the customer</param>
        /// <returns>Returns the customer</returns>
        /// <remarks>
        /// The associated entities specified for the customer would indicate that the GroupMembership and Rewards collections would each load their
        /// related associated entities as well
        /// </remarks>
        Task<Customer> LoadCustomerByIdAsync(int id, Customer.Entities entities, CancellationToken token);
        /// <summary>
        /// Locates the customer based on the Uid
        /// </summary>
        /// <param name="uid">The uid of the customer to locate</param>
        /// <param name="entities">Indicates the associated entities that should load along with the customer</param>
        /// <returns>Returns the customer</returns>
        /// <remarks>
        /// The associated entities specified for the customer would indicate that the GroupMembership and Rewards collections would each load their
        /// related associated entities as well
        /// </remarks>
        Task<Customer> LoadCustomerByUidAsync(Guid uid, Customer.Entities entities, CancellationToken token);
        /// <summary>
        /// Locates the customer based on the account number
        /// </summary>
        /// <param name="accountNumber">The account number of the customer to locate</param>
        /// <param name="entities">Indicates the associated entities that should load along with the customer</param>
        /// <returns>Returns the customer</returns>
        /// <remarks>
        /// The associated entities specified for the customer would indicate that the GroupMembership and Rewards collections would each load their
        /// related associated entities as well
        /// </remarks>
        Task<Customer> LoadCustomerByAccountNumberAsync(string accountNumber, Customer.Entities entities, CancellationToken token);

        /// <summary>
        /// Returns the customer group memberships to the calling application
        /// </summary>
        /// <param name="id">The unique identifier of the customer</param>
        /// <returns>Returns the a collection of group memberships</returns>
        Task<List<SubscriberGroupMembership>> GetGroupMembershipByCustomerIdAsync(int id, SubscriberGroupMembership.Entities entities, CancellationToken token);

        /// <summary>
        /// Handles creating, updating, or deleting the group membership based on the modified state of the passed SubscriberGroupMembership parameter
        /// </summary>
        /// <param name="membership">The SubscriberGroupMembership object containing all the updates that should occur</param>
        /// <remarks>
        /// The SubscriberGroupMembership object should know what it wants done with this method, create, update, delete
        /// </remarks>
        ValueOrProblems<SubscriberGroupMembership> SaveGroupMembership(SubscriberGroupMembership membership, bool queueExceptions, bool createEntities);
        /// <summary>
        /// Cancellable form of SaveGroupMembership. The create, update or delete action comes from
        /// the membership object's own modified state, not from which method is called.
        /// </summary>
        Task<ValueOrProblems<SubscriberGroupMembership>> SaveGroupMembershipAsync(SubscriberGroupMembership membership, bool queueExceptions, bool createEntities, CancellationToken token);

        /// <summary>
        /// Returns all the active alert notifications based on the customer id
        /// </summary>
        /// <param name="customerId">The unique identifier of a customer</param>
        /// <returns>Returns a list of all the current active alert notifications</returns>
        Task<List<AlertNotification>> GetActiveAlertNotificationsAsync(int customerId, CancellationToken token);

        /// <summary>
        /// Returns all active coupons available based on the Club.Entities passed in.  To get all the coupons set channels to Coupon.Entities.All.
        /// </summary>
        /// <param name="associatedEntities">Associated entities to be loaded along with the coupons</param>
        /// <returns>Returns a  collection of coupons</returns>
        List<Coupon> GetAllActiveCouponsByChannel(Order.Channels channels, Coupon.Entities associatedEntities);

        /// <summary>
        /// Returns the coupons available on the customer's account.
        /// </summary>
        /// <param name="customerUid">The unique identifier of a customer</param>
        /// <param name="associatedEntities">Associated entities to be loaded along with the coupons</param>
        /// <returns>Returns a collection of customer coupons.</returns>
        Task<List<CustomerCoupon>> GetCouponsByCustomerUidAsync(Guid customerUid, Coupon.Entities associatedEntities, CancellationToken token);

        /// <summary>
        /// Returns a list of visit transactions for the customer.
        /// </summary>
        /// <param name="customerId">Returns the completed visit transaction list of the customer.</param>
        Task<List<VisitTransaction>> GetVisitTransactionsByCustomerId(int customerId, VisitTransaction.Entities associatedEntities, CancellationToken token);
        /// <summary>
        /// Guid-keyed twin of the visit transaction lookup by customer id. Neither name carries the
        /// Async suffix, but both return Task and take a token, so they must be awaited like the
        /// other Async members.
        /// </summary>
        Task<List<VisitTransaction>> GetVisitTransactionsByCustomerUid(Guid customerUid, VisitTransaction.Entities associatedEntities, CancellationToken token);

        /// <summary>
        /// Returns the active visit types.
        /// </summary>
        Task<VisitTypes> GetActiveVisitTypesAsync(VisitType.Entities associatedEntities, CustomerSignupPoints signupPoints, CancellationToken token);

        /// <summary>
        /// Records a visit
        /// </summary>
        /// <param name="accountInfo">phone number needed to track visit</param>
        /// <param name="typeCode">account that is doing the visit tracking</param>
        /// <param name="quantity">the units of activity (ex: minutes)</param>
        /// <param name="associatedEntities">use the includeAlertNotifications to notify cashier of customer important messages</param>
        Task<RecordVisitTransactionByAccountInfoResponse> RecordVisitTransaction(string accountInfo, string typeCode, CustomerSignupPoints signupSource, string externalUser, int quantity,
            Customer.Entities associatedEntities, CancellationToken token);


        /// <summary>
        /// Returns the frequent buyer program balances assoicated.
        /// </summary>
        /// <param name="customerId">The customer id to retrieve the frequent buyer balances for.</param>
        /// <returns>The frequent buyer program balances list collection associated.</returns>
        Task<List<FrequentBuyerProgramBalance>> GetFrequentBuyerProgramBalancesByCustomerIdAsync(int customerId, CancellationToken token);
        /// <summary>
        /// Guid-keyed twin of the balance lookup by customer id, with the same result shape.
        /// </summary>
        Task<List<FrequentBuyerProgramBalance>> GetFrequentBuyerProgramBalancesByCustomerUidAsync(Guid customerUid, CancellationToken token);

        /// <summary>
        /// Returns the discount rules for one customer. The channel filter narrows the rules to the
        /// given order channels, and the entity flags choose which related data is loaded with each
        /// rule.
        /// </summary>
        Task<IList<DiscountRule>> GetDiscountRulesByCustomerUidAsync(Guid customerUid, Order.Channels channelFilter, DiscountRule.Entities associatedEntities, CancellationToken token);

        /// <summary>
        /// Calculates the entered transaction
        /// </summary>
        /// <param name="transaction">The transaction to calculate the promotions and discounts on</param>
        /// <param name="couponCodes">Coupons codes to consider when calculating promotions and discounts</param>
        /// <param name="cancellationToken">Cancellation token</param>
        /// <returns>The calculated order with all its parts</returns>
        Task<TransactionCalculation> CalculateTransactionAsync(Transaction transaction, List<string> couponCodes, List<int> excludedDiscountIds, CancellationToken cancellationToken);

        /// <summary>
        /// Calculates the entered order
        /// </summary>
        /// <param name="order">The order to calculate the promotions and discounts on</param>
        /// <param name="couponCodes">Coupons codes to consider when calculating promotions and discounts</param>
        /// <param name="options">The calculation options to determine if the order should be recalculated or not</param>
        /// <returns>The calculated order with all its parts</returns>
        /// <remarks>The order parameter being passed in should never have been saved before.</remarks>
        Task<OrderCalculation> CalculateOrderAsync(Order order, List<string> couponCodes, List<int> excludedDiscountIds, int? options, CancellationToken token);

        /// <summary>
        /// Returns the orders awaiting pickup for a customer, selected by Guid. The entity flags
        /// decide which parts of each order are populated.
        /// </summary>
        Task<IList<Order>> GetPickupOrdersByCustomerUidAsync(Guid customerUid, Order.Entities associatedEntities, CancellationToken token);

        /// <summary>
        /// Despite the missing Async suffix, this returns a Task and must be awaited. It pairs with
        /// the Guid-keyed overload on the next line.
        /// </summary>
        Task<IList<Transaction>> GetTransactionsByCustomerId(int customerId, Transaction.Entities associatedEntities, CancellationToken token);
        /// <summary>
        /// Guid-keyed twin of the transaction lookup by customer id.
        /// </summary>
        Task<IList<Transaction>> GetTransactionsByCustomerUid(Guid customerUid, Transaction.Entities associatedEntities, CancellationToken token);

        /// <summary>
        /// Saves a club membership. The queueExceptions and createEntities flags carry the same
        /// meaning as on the other Save members, and failures come back as problems in the result
        /// rather than as a plain value.
        /// </summary>
        Task<ValueOrProblems<ClubMembership>> SaveClubMembershipAsync(ClubMembership membership, bool queueExceptions, bool createEntities, CancellationToken token);

        /// <summary>
        /// Loads inventory for one product. When allLocations is true the result covers every
        /// location rather than only the current store.
        /// </summary>
        Task<StoreInventory> LoadStoreInventoryAsync(int productId, bool allLocations, StoreInventory.Entities associatedEntities, CancellationToken token);

        /// <summary>
        /// Converts an external product lookup code into the host's integer product id, which the
        /// id-keyed calls such as LoadStoreInventoryAsync need.
        /// </summary>
        Task<int> ProductIdFromBusinessKeyAsync(string lookupCode, CancellationToken token);

        /// <summary>
        /// Find all discounts available based on the accountInfo, amount, quantity, and associatedEntities.  If multiple customers are returned, the cashier should be presented a list 
        ///     to choose based on the accountInfo typed.
        /// </summary>
        /// <param name="accountInfo">phone # or account # of the customer</param>
        /// <param name="amount">the amount that the discount will be applied to</param>
        /// <param name="quantity">the quantity that the discount will be applied to</param>
        /// <param name="associatedEntities">Rewards.Entities.Details is required if you want the discounts.</param>
        /// <returns>CustomerDiscount with customer and Rewards</returns>
        Task<CustomerDiscounts> FindSuggestedDiscountsByAccountInfoAsync(string accountInfo, decimal amount,decimal quantity, Customer.Entities associatedEntities, CancellationToken token);


        /// <summary>
        /// Returns every store, with related data chosen by the entity flags.
        /// </summary>
        Task<IList<Store>> GetAllStoresAsync(Store.Entities associatedEntities, CancellationToken token = default(CancellationToken));

        /// <summary>
        /// Converts an external store code into the host's integer store id, for the calls that
        /// take storeId.
        /// </summary>
        Task<int> StoreIdFromBusinessKeyAsync(string storeCode, CancellationToken token);

        /// <summary>
        /// Blocking call that returns the device this connector is running as.
        /// </summary>
        Device GetCurrentDevice();

        /// <summary>
        /// Cancellable form of GetCurrentDevice.
        /// </summary>
        Task<Device> GetCurrentDeviceAsync(CancellationToken token);

        /// <summary>
        /// Saves a payment method under the given store. The result carries either the saved method
        /// or the problems reported by the host.
        /// </summary>
        ValueOrProblems<PaymentMethod> SavePaymentMethod(int storeId, PaymentMethod method, bool queueExceptions, bool createEntities);
        /// <summary>
        /// Cancellable form of SavePaymentMethod, with the same store scoping.
        /// </summary>
        Task<ValueOrProblems<PaymentMethod>> SavePaymentMethodAsync(int storeId, PaymentMethod method, bool queueExceptions, bool createEntities, CancellationToken token);

        /// <summary>
        /// Returns all active events
        /// </summary>
        /// <param name="entities">Associated entities to be loaded</param>
        List<Event> GetAllEvents( Event.Entities entities);
        /// <summary>
        /// Cancellable form of GetAllEvents. It returns IList where the blocking form returns List,
        /// so callers that switch between the two should not rely on List-only members.
        /// </summary>
        Task<IList<Event>> GetAllEventsAsync(Event.Entities entities, CancellationToken token);

        /// <summary>
        /// Handles creating, updating, or deleting the event membership based on the modified state of the passed EventMembership parameter
        /// </summary>
        /// <param name="membership">The EventMembership object containing all the updates that should occur</param>
        /// <remarks>
        /// The EventMembership object should know what it wants done with this method, create, update, delete
        /// </remarks>
        ValueOrProblems<EventMembership> SaveEventMembership(EventMembership membership, bool queueExceptions, bool createEntities);
        /// <summary>
        /// Cancellable form of SaveEventMembership. The action to perform is taken from the
        /// membership object's state.
        /// </summary>
        Task<ValueOrProblems<EventMembership>> SaveEventMembershipAsync(EventMembership membership, bool queueExceptions, bool createEntities, CancellationToken token);

        /// <summary>
        /// More than one customer can be returned for a single email address, so callers must
        /// handle zero, one or many matches.
        /// </summary>
        IList<Customer> GetAllCustomersByEmailAddress(string emailAddress, Customer.Entities entities);
        /// <summary>
        /// Cancellable form of GetAllCustomersByEmailAddress, with the same zero, one or many
        /// result.
        /// </summary>
        Task<IList<Customer>> GetAllCustomersByEmailAddressAsync(string emailAddress, Customer.Entities entities, CancellationToken token);

        /// <summary>
        /// Handles deleting the specified customer group membership
        /// </summary>
        /// <param name="id">The id of the customer group membership to delete</param>
        void DeleteGroupMembership(int id);
        /// <summary>
        /// Cancellable form of DeleteGroupMembership. It deletes by membership id, not by customer
        /// id.
        /// </summary>
        Task DeleteGroupMembershipAsync(int id, CancellationToken token);

        /// <summary>
        /// One postal code can map to several city and region pairs, so the result is a list and
        /// may hold more than one choice.
        /// </summary>
        List<CityAndRegion> CustomerCityAndRegionFromPostalCode(string postalCode);
        /// <summary>
        /// Cancellable form of the postal code lookup, with the same possibly-multiple result.
        /// </summary>
        Task<List<CityAndRegion>> CustomerCityAndRegionFromPostalCodeAsync(string postalCode, CancellationToken token);

        /// <summary>
        /// Sets an alert notification as acknowledged.
        /// </summary>
        Task<ValueOrProblems<bool>> AcknowledgeAlertNotificationAsync(
            int notificationId,
            string externalUser,
            DateTime utcNow,
            CancellationToken token);

        /// <summary>
        /// Gets the coupon data by coupon code.
        /// </summary>
        Task<Coupon> LoadCouponByCodeAsync(string couponCode, Coupon.Entities associatedEntities, CancellationToken token);

        /// <summary>
        /// Handles the redemption of the assigned coupon.
        /// </summary>
        /// <param name="id">The unique identifier of the coupon</param>
        /// <param name="customerId">The unique identifier of the customer</param>
        /// <param name="quantity">The quantity of coupon</param>
        /// <returns>Returns if this was successfully completed</returns>
        bool RedeemCoupon(int id, int customerId, int quantity);
        /// <summary>
        /// Cancellable form of RedeemCoupon. A false result means the redemption did not complete,
        /// and the caller must handle that case rather than assume success.
        /// </summary>
        Task<bool> RedeemCouponAsync(int id, int customerId, int quantity, CancellationToken token);

        /// <summary>
        /// Handles the recording of a discount
        /// </summary>
        /// <param name="id">The unique identifier of the discount</param>
        /// <param name="customerId">The unique identifier of the customer</param>
        /// <param name="quantity">The quantity of discounts</param>
        /// <returns>Returns if this was successful</returns>
        bool RedeemDiscount(int id, int customerId, int quantity);
        /// <summary>
        /// Cancellable form of RedeemDiscount, which also reports success as a bool.
        /// </summary>
        Task<bool> RedeemDiscountAsync(int id, int customerId, int quantity, CancellationToken token);

        /// <summary>
        /// Submits a request for the current balance on the gift card. 
        /// </summary>
        Task<GiftCardBalanceResponse> GiftCardBalanceAsync(string text, bool swiped, CancellationToken token);

        /// <summary>
        /// Sets the status of all the order packages to picked up.  If no packages are sent, then all will be picked up.
        /// </summary>
        void PickupPackage(
            int orderId,
            List<int> packageIdList,
            DateTime pickupDate,
            string comment,
            int locationId);
        /// <summary>
        /// Sets the status of all the order packages to picked up.  If no packages are sent, then all will be picked up.
        /// </summary>
        Task PickupPackageAsync(
            int orderId,
            List<int> packageIdList,
            DateTime pickupDate,
            string comment,
            int locationId,
            CancellationToken token);

        /// <summary>
        /// Handles creating, updating, or deleting the shipping address based on the modified state of the passed address parameter
        /// </summary>
        /// <param name="shippingAddress">The address object containing all the updates that should occur</param>
        /// <remarks>
        /// The Address object should know what it wants done with this method, create, update, delete
        /// </remarks>
        ValueOrProblems<ShippingAddress> SaveShippingAddress(ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, int saveOptions);
        /// <summary>
        /// Handles creating, updating, or deleting the shipping address based on the modified state of the passed address parameter
        /// </summary>
        /// <param name="shippingAddress">The address object containing all the updates that should occur</param>
        /// <remarks>
        /// The Address object should know what it wants done with this method, create, update, delete
        /// </remarks>
        Task<ValueOrProblems<ShippingAddress>> SaveShippingAddressAsync(ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, int saveOptions, CancellationToken token);

        /// <summary>
        /// Returns a collection of Store Payment Methods for a specific customer in a given store
        /// </summary>
        /// <param name="storeId">The unique identifier of the store</param>
        /// <param name="customerId">The unique identifier of the customer</param>
        /// <param name="entities">indicates the associated entities to be loaded with the payment methods</param>
        /// <returns>Returns a list of the store payment methods available for the customer</returns>
        IList<PaymentMethod> GetStorePaymentMethodsByCustomer(int storeId, int customerId, PaymentMethod.Entities entities);
        /// <summary>
        /// Cancellable form of GetStorePaymentMethodsByCustomer, scoped to both the store and the
        /// customer.
        /// </summary>
        Task<IList<PaymentMethod>> GetStorePaymentMethodsByCustomerAsync(int storeId, int customerId, PaymentMethod.Entities entities, CancellationToken token);

        /// <summary>
        /// Gets all order information about the order identified
        /// </summary>
        /// <param name="orderId">The unique identifier of the order to locate</param>
        /// <returns>Returns the order information</returns>
        Order LoadOrder(int orderId, Order.Entities entities);
        /// <summary>
        /// Cancellable form of LoadOrder. The entity flags decide which parts of the order come
        /// back populated.
        /// </summary>
        Task<Order> LoadOrderAsync(int orderId, Order.Entities entities, CancellationToken token);

        /// <summary>
        /// Moves the Order Status to OrderProcessing to begin the processing of the order
        /// </summary>
        /// <param name="id">The unique identifier of the order to process</param>
        /// <returns>Returns to if the status was changed to OrderProcessing</returns>
        ValueOrProblems<bool> ProcessOrder(int id);

        /// <summary>
        /// Cancels the order with the order id.
        /// </summary>
        /// <param name="orderId">The unique identifier of the order</param>
        /// <param name="reasonCode">The reason code for canceling the order</param>
        /// <returns>Returns if it worked or not</returns>
        bool CancelOrder(int orderId, string reasonCode);

        /// <summary>
        /// Submits an order together with its extra info. The flag names follow the other Save
        /// calls, and failures are returned as problems in the result.
        /// </summary>
        ValueOrProblems<Order> SubmitOrderWithInfo(Order order, OrderInfo info, bool queueExceptions, bool createdNeededEntities);

        /// <summary>
        /// Cancellable form of ProcessOrder. The token parameter is named none, but it is an
        /// ordinary CancellationToken and is honoured like the others.
        /// </summary>
        Task<ValueOrProblems<bool>> ProcessOrderAsync(int id, CancellationToken none);

        /// <summary>
        /// Retrieves the Quantity limits based on a list of business keys
        /// </summary>
        List<QuantityLimit> GetCustomerQuantityLimits(int customerId, List<string> codesList);

        /// <summary>
        /// Saves the information of the order to the repository that is hosting this service.
        /// </summary>
        /// <param name="queueExceptions">Not of any significance at this time</param>
        /// <param name="createNeededEnitites">Set this to true if you need any entities created or validate</param>
        ValueOrProblems<Transaction> SubmitTransactionWithBalances(Transaction transaction, List<LoyaltyBalance> loyaltyBalances, bool localCustomer, bool queueExceptions, bool createNeededEnitites);

        /// <summary>
        /// Records that a customer's age was verified, by which method and by whom. The
        /// verification date is nullable, so it may be left unset.
        /// </summary>
        ValueOrProblems<bool> CustomerAgeVerified(int customerId, Customer.AgeVerificationMethod method, string verifiedBy, DateTime? verifiedDate);

        /// <summary>
        /// Attaches a note to the customer with the given id.
        /// </summary>
        void AddCustomerNote(int customerId, CustomerNote note);
        /// <summary>
        /// Cancellable form of AddCustomerNote.
        /// </summary>
        Task AddCustomerNoteAsync(int customerId, CustomerNote note, CancellationToken token);

        /// <summary>
        /// Handles deleting the specified customer address
        /// </summary>
        /// <param name="id">The id of the customer address to delete</param>
        void DeleteShippingAddress(int id);
        /// <summary>
        /// Cancellable form of DeleteShippingAddress. It deletes by address id.
        /// </summary>
        Task DeleteShippingAddressAsync(int id, CancellationToken token);

        /// <summary>
        /// Makes the given address the customer's primary shipping address. A false result means
        /// the change did not happen.
        /// </summary>
        bool MakeShippingAddressPrimary(int addressId);
        /// <summary>
        /// Marks a customer coupon as used, keyed by the customer coupon id rather than by coupon
        /// code.
        /// </summary>
        bool MarkCustomerCouponUsed(int id);
        /// <summary>
        /// Cancellable form of MarkCustomerCouponUsed.
        /// </summary>
        Task<bool> MarkCustomerCouponUsedAsync(int id, CancellationToken token);
        /// <summary>
        /// Returns per-product balances within one frequent buyer program. Both the customer id and
        /// the program id are required.
        /// </summary>
        Task<IList<FrequentBuyerProductBalance>> GetFrequentBuyerProductBalancesAsync(int customerId, int programId, CancellationToken token);
        /// <summary>
        /// Looks up a return by the store and the external transaction id that the checkout holds,
        /// rather than by the host's own id.
        /// </summary>
        Task<TransactionReturn> GetTransactionReturnFromExternalKeyAsync(int storeId, string externalId, CancellationToken token);

        /// <summary>
        /// Activates the gift card and returns the balance left after activation
        /// </summary>
        /// <param name="customerId">The unique identifier of the customer that is associated to this activation</param>
        /// <param name="cardNumber">Card number to the activate for the cusomter</param>
        /// <param name="swiped">Set this to true if the card is being presented at the register</param>
        /// <param name="orderId">The unique identifier of the order that this gift card is being activated for</param>
        /// <param name="amount">The initial balance on the gift card</param>
        Task<GiftCardActivateResponse> GiftCardActivateAsync(int customerId,
            string cardNumber,
            bool swiped,
            int orderId,
            decimal amount,
            CancellationToken token);

        /// <summary>
        /// Credits the amount to the gift card and returns the available balance remaining on teh gift card.
        /// </summary>
        Task<GiftCardCreditResponse> GiftCardCreditAsync(int customerId,
            string cardNumber,
            bool swiped,
            int orderId,
            decimal amount,
            CancellationToken token);

        /// <summary>
        /// Returns the remaining balance after taking the amount off the gift card.
        /// </summary>
        Task<GiftCardChargeResponse> GiftCardChargeAsync(int customerId,
            string cardNumber,
            bool swiped,
            int orderId,
            decimal amount,
            CancellationToken token);


        /// <summary>
        /// Captures loyalty tender from a customer selected by integer id. This blocking form
        /// returns ValueOrProblems, while the Uid form on the next line returns a response object
        /// instead.
        /// </summary>
        ValueOrProblems<bool> LoyaltyTenderCapture(int customerId, decimal amount);
        /// <summary>
        /// Guid-keyed capture. Its response type differs from the id-keyed form, so the two results
        /// are checked in different ways.
        /// </summary>
        Task<LoyaltyTenderCaptureByUidResponse> LoyaltyTenderCaptureByUidAsync(Guid customerUid,
            decimal amount,
            CancellationToken token);

        /// <summary>
        /// Credits loyalty tender to a customer selected by integer id. Like the capture pair, its
        /// result shape differs from the Uid form.
        /// </summary>
        ValueOrProblems<bool> LoyaltyTenderCredit(int customerId, decimal amount);
        /// <summary>
        /// Guid-keyed loyalty tender credit, returning its own response type.
        /// </summary>
        Task<LoyaltyTenderCreditByUidResponse> LoyaltyTenderCreditByUidAsync(Guid customerUid,
            decimal amount,
            CancellationToken token);

        /// <summary>
        /// Creates a customer in one step and then joins the given groups. The cashier code and
        /// signup point are recorded with the signup, and loadEntities decides what the returned
        /// customer carries. The problems side of the result should be checked before the customer
        /// is used.
        /// </summary>
        Task<ValueOrProblems<Customer>> QuickSignupAsync(
                Customer customer,
                string cashierCode,
                CustomerSignupPoints signupPoint,
                Customer.Entities loadEntities,
                IEnumerable<int> groupsToJoin,
                CancellationToken token
            );

        /// <summary>
        /// Partial-match quick search. maxRows caps how many rows come back.
        /// </summary>
        Task<List<QuickSearchCustomer>> QuickSearchCustomerAsync(string searchCriteria, int maxRows, CancellationToken token);
        /// <summary>
        /// Exact-match form of the quick search, with the same maxRows cap.
        /// </summary>
        Task<List<QuickSearchCustomer>> QuickSearchCustomerExactAsync(string searchCriteria, int maxRows, CancellationToken token);
        /// <summary>
        /// Full customer search under a SearchRestriction. It returns full Customer objects shaped
        /// by the entity flags, which makes it heavier than the quick search results.
        /// </summary>
        Task<List<Customer>> SearchCustomerAsync(
            SearchRestriction restriction,
            int maxRows,
            Customer.Entities assocatedEntities,
            CancellationToken token);

        /// <summary>
        /// Loads the shipping options according to the customer/packages/order lines the shipping options can be customized and returned that is
        /// available for the customer.  There is a fee that may be charged for some of the shipping options that need calculated.
        /// </summary>
        List<ShippingOptions> GetShippingOptionsByLocation(
                int customerId,
                List<OrderPackage> packages,
                List<OrderLine> lines,
                bool webOrder,
                bool shipToLocation);

        /// <summary>
        /// Loads one store. The parameter named locations is the Store.Entities selection of which
        /// related data to load.
        /// </summary>
        Store LoadStore(int storeId, Store.Entities locations);

        /// <summary>
        /// Returns the locations that belong to one store.
        /// </summary>
        StoreLocations GetLocationsByStore(int storeId, Location.Entities associatedEntities);

        /// <summary>
        /// Returns the country list, with related data chosen by the entity flags.
        /// </summary>
        IList<Country> GetCountryList(Country.Entities associatedEntities);
        /// <summary>
        /// Cancellable form of GetCountryList.
        /// </summary>
        Task<IList<Country>> GetCountryListAsync(Country.Entities associatedEntities, CancellationToken token);
        /// <summary>
        /// Returns the state list, with related data chosen by the entity flags.
        /// </summary>
        IList<State> GetStateList(State.Entities associatedEntities);
        /// <summary>
        /// Cancellable form of GetStateList.
        /// </summary>
        Task<IList<State>> GetStateListAsync(State.Entities associatedEntities, CancellationToken token);
        /// <summary>
        /// Checks a device key. It takes the parent window, so any UI it shows is owned by that
        /// form, and it should be called on the UI thread.
        /// </summary>
        bool TestDeviceKey(IWin32Window parentWindow, string deviceKey);
    }
}
