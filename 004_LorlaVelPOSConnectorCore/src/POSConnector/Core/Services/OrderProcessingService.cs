/*
 * Adapts a remote order-processing web service for the POS connector. Most public members wrap a
 * single service call, and a small family of private wrappers gives each call its own fresh
 * client, which is closed on success or aborted on failure. The endpoint URL and the device key
 * are read from ConnectorSettings.Current on every call, so a settings change applies to the next
 * call without rebuilding this object. Synchronous members block until the reply arrives, while
 * asynchronous members race the reply against a cancellation token. Save and process operations
 * return ValueOrProblems, which pairs the returned entity or flag with the service's problem
 * reports. TestDeviceKey is the only member that shows message boxes to the user.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Base.Services;
using LorlaVel.VSFramework.OrderProcessing;
using BLEntity = LorlaVel.VSFramework.OrderProcessing;

namespace POSConnector.Core.Services
{
    /// <summary>
    /// Implements IOrderProcessingService. Every public method except TestDeviceKey passes
    /// DeviceKey to the service, either as the first argument or as the request's client key. The
    /// alias BLEntity and the fully qualified LorlaVel.VSFramework.OrderProcessing prefix name the
    /// same namespace, so BLEntity.Customer and LorlaVel.VSFramework.OrderProcessing.Customer are
    /// the same type. That namespace also holds a type named Client, which is separate from the
    /// OrderProcessingClient proxy.
    /// </summary>
    public class OrderProcessingService : IOrderProcessingService
    {
        /// <summary>
        /// The factory builds a new client every time it is invoked, and each CallService or
        /// CallServiceAsync invocation calls it exactly once. No proxy is ever shared between
        /// calls, so closing or aborting one client cannot affect another call running at the same
        /// time.
        /// </summary>
        private readonly Func<OrderProcessingClient> _serviceFactory = () => GetOrderProcessingWebService();

        /// <summary>
        /// This is read again on every access rather than cached. Calls made after the setting
        /// changes therefore send the new key, including calls that reuse this same service
        /// instance.
        /// </summary>
        private static string DeviceKey => ConnectorSettings.Current.DeviceKey;

        /// <summary>
        /// Chooses the base URL when the client is created: if UseDefaultUrl is true it uses
        /// StandardUrl, otherwise CustomUrl. Because the factory calls this each time, switching
        /// the setting redirects the very next call.
        /// </summary>
        private static OrderProcessingClient GetOrderProcessingWebService()
        {
            return GetOrderProcessingWebService(ConnectorSettings.Current.UseDefaultUrl ? ConnectorSettings.Current.StandardUrl : ConnectorSettings.Current.CustomUrl);
        }

        /// <summary>
        /// Appends the fixed service path to the base URL without checking whether the URL already
        /// ends in a slash. For example, a base of X becomes X/WS14/OrderProcessing.svc. The
        /// binding and any other client setup come from WebServices.GetOrderProcessingClient.
        /// </summary>
        private static OrderProcessingClient GetOrderProcessingWebService(string baseUrl)
        {
            var endPoint = new EndpointAddress($@"{baseUrl}/WS14/OrderProcessing.svc");
            return WebServices.GetOrderProcessingClient(endPoint);
        }

        /// <summary>
        /// Registers this device with the service, sending the version and register number along
        /// with the configured key. The registration entity is returned exactly as the service
        /// sends it.
        /// </summary>
        public async Task<BLEntity.DeviceRegistration> RegisterDeviceAsync(string version, string registerNumber, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.RegisterDeviceAsync(DeviceKey, version, registerNumber).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Synchronous and asynchronous members usually come in pairs like this one. Both halves
        /// call the same service operation; the only difference is whether the caller's thread
        /// blocks or awaits with a cancellation token.
        /// </summary>
        public LorlaVel.VSFramework.OrderProcessing.Client GetClient(LorlaVel.VSFramework.OrderProcessing.Client.Entities entities)
        {
            return CallService(svc => svc.LoadClient(DeviceKey, entities));
        }

        public async Task<LorlaVel.VSFramework.OrderProcessing.Client> GetClientAsync(LorlaVel.VSFramework.OrderProcessing.Client.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.LoadClientAsync(DeviceKey, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }
        /// <summary>
        /// The entities flags are passed straight through to the service, so the set of related
        /// data loaded with each returned object is decided entirely by the caller.
        /// </summary>
        public List<LorlaVel.VSFramework.OrderProcessing.Club> GetAllClubs(LorlaVel.VSFramework.OrderProcessing.Club.Entities entities)
        {
            return CallService(svc => svc.GetAllClubs(DeviceKey, entities));
        }

        public async Task<List<LorlaVel.VSFramework.OrderProcessing.Club>> GetAllClubsAsync(LorlaVel.VSFramework.OrderProcessing.Club.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllClubsAsync(DeviceKey, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Filters pickup locations by the storeId passed in. That id is sent as given and is never
        /// resolved from a store code here; StoreIdFromBusinessKeyAsync is the member that converts
        /// a code into an id.
        /// </summary>
        public List<LorlaVel.VSFramework.OrderProcessing.Location> GetPickupLocations(int storeId, LorlaVel.VSFramework.OrderProcessing.Location.Entities entities)
        {
            return CallService(svc => svc.GetPickupLocations(DeviceKey, storeId, entities));
        }

        public async Task<List<LorlaVel.VSFramework.OrderProcessing.Location>> GetPickupLocationsAsync(int storeId, LorlaVel.VSFramework.OrderProcessing.Location.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetPickupLocationsAsync(DeviceKey, storeId, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Looks up addresses by the integer customer id. The Uid overloads below call a separate
        /// service operation that takes the customer's Guid instead.
        /// </summary>
        public List<LorlaVel.VSFramework.OrderProcessing.ShippingAddress> GetAllShippingAddressesByCustomerId(int customerId, LorlaVel.VSFramework.OrderProcessing.ShippingAddress.Entities entities)
        {
            return CallService(svc => svc.GetAllShippingAddressesByCustomer(DeviceKey, customerId, entities));
        }

        public async Task<List<LorlaVel.VSFramework.OrderProcessing.ShippingAddress>> GetAllShippingAddressesByCustomerIdAsync(int customerId, LorlaVel.VSFramework.OrderProcessing.ShippingAddress.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllShippingAddressesByCustomerAsync(DeviceKey, customerId, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public List<LorlaVel.VSFramework.OrderProcessing.ShippingAddress> GetAllShippingAddressesByCustomerUid(Guid customerUid, LorlaVel.VSFramework.OrderProcessing.ShippingAddress.Entities entities)
        {
            return CallService(svc => svc.GetAllShippingAddressesByCustomerUid(DeviceKey, customerUid, entities));
        }

        public async Task<List<LorlaVel.VSFramework.OrderProcessing.ShippingAddress>> GetAllShippingAddressesByCustomerUidAsync(Guid uid, LorlaVel.VSFramework.OrderProcessing.ShippingAddress.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllShippingAddressesByCustomerUidAsync(DeviceKey, uid, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public List<LorlaVel.VSFramework.OrderProcessing.SubscriberGroup> GetAvailableStoreSubscriberGroups(LorlaVel.VSFramework.OrderProcessing.CustomerSignupPoints points, LorlaVel.VSFramework.OrderProcessing.SubscriberGroup.Entities entities)
        {
            return CallService(svc => svc.GetAvailableStoreSubscriberGroups(DeviceKey, points, entities));
        }

        public async Task<List<LorlaVel.VSFramework.OrderProcessing.SubscriberGroup>> GetAvailableStoreSubscriberGroupsAsync(LorlaVel.VSFramework.OrderProcessing.CustomerSignupPoints points, LorlaVel.VSFramework.OrderProcessing.SubscriberGroup.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAvailableStoreSubscriberGroupsAsync(DeviceKey, points, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Takes no entities flags, unlike most loaders here. Whatever list the service returns
        /// goes back to the caller unchanged.
        /// </summary>
        public async Task<List<FrequentBuyerProgramBalance>> GetFrequentBuyerProgramBalancesByCustomerIdAsync(int customerId, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetFrequentBuyerProgramBalancesAsync(DeviceKey, customerId).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<List<FrequentBuyerProgramBalance>> GetFrequentBuyerProgramBalancesByCustomerUidAsync(Guid customerUid, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetFrequentBuyerProgramBalancesByCustomerUidAsync(DeviceKey, customerUid).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// The channel filter and entity flags go straight to the store-level discount rule query.
        /// The result is typed as IList even though the service call supplies the list.
        /// </summary>
        public async Task<IList<LorlaVel.VSFramework.OrderProcessing.DiscountRule>> GetDiscountRulesByCustomerUidAsync(Guid customerUid,
            BLEntity.Order.Channels channelFilter, BLEntity.DiscountRule.Entities associatedEntities,
            CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetStoreDiscountRulesByCustomerUidAsync(DeviceKey, customerUid, channelFilter, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        /// <summary>
        /// Only the request-object form of this operation is used. The response carries the
        /// computed result together with info and problems, and all three are needed to build the
        /// returned TransactionCalculation.
        /// </summary>
        public async Task<TransactionCalculation> CalculateTransactionAsync(BLEntity.Transaction transaction, List<string> couponCodes, List<int> excludedDiscountIds,
            CancellationToken token)
        {

            // The coupon codes and the excluded discount ids are placed on the request as the same
            // list references the caller passed in; they are not copied.
            var request = new CalculateTransactionDiscountsRequest
            {
                clientKey = DeviceKey,
                transaction = transaction,
                coupons = couponCodes,
                excludedDiscountIds = excludedDiscountIds
            };
            var calculateResponse = await CallServiceAsync(token, async svc => await svc.CalculateTransactionDiscountsAsync(request).ConfigureAwait(false))
                .ConfigureAwait(false);
            // The response has already been awaited by this point, so reading its result field
            // does not block. A service fault would have been thrown by the wrapper before this
            // line runs.
            var calculateResult = calculateResponse.CalculateTransactionDiscountsResult;
            // The informational messages and the problem reports are kept separate from the
            // calculation result, so callers can show them without changing the result itself.
            return new TransactionCalculation(calculateResult, calculateResponse.info, calculateResponse.problems);
        }

        /// <summary>
        /// Works like CalculateTransactionAsync but for an order. The extra nullable options value
        /// is copied onto the request exactly as given, including when it is null.
        /// </summary>
        public async Task<OrderCalculation> CalculateOrderAsync(BLEntity.Order order, List<string> couponCodes, List<int> excludedDiscountIds, int? options,
            CancellationToken token)
        {

            var request = new CalculateOrderRequest
            {
                clientKey = DeviceKey,
                order = order,
                coupons = couponCodes,
                excludedDiscountIds = excludedDiscountIds,
                options = options
            };
            var calculateResponse = await CallServiceAsync(token, async svc => await svc.CalculateOrderAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            var calculateResult = calculateResponse.CalculateOrderResult;
            // The returned OrderCalculation bundles the service's result with its info and
            // problems lists in the same order as the transaction version above.
            return new OrderCalculation(calculateResult, calculateResponse.info, calculateResponse.problems);
        }

        public async Task<IList<BLEntity.Order>> GetPickupOrdersByCustomerUidAsync(Guid customerUid, BLEntity.Order.Entities associatedEntities,
            CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetPickupOrdersByCustomerUidAsync(DeviceKey, customerUid, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        /// <summary>
        /// Although the name has no Async suffix, this returns a Task and honors the token just
        /// like the other asynchronous members do.
        /// </summary>
        public async Task<IList<BLEntity.Transaction>> GetTransactionsByCustomerId(int customerId, BLEntity.Transaction.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllTransactionsByCustomerAsync(DeviceKey, customerId, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        public async Task<IList<BLEntity.Transaction>> GetTransactionsByCustomerUid(Guid customerUid, BLEntity.Transaction.Entities associatedEntities,
            CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllTransactionsByCustomerUidAsync(DeviceKey, customerUid, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        /// <summary>
        /// The save flags queueExceptions and createEntities are passed positionally into the
        /// request constructor, so their order must match that constructor's signature.
        /// </summary>
        public async Task<ValueOrProblems<LorlaVel.VSFramework.OrderProcessing.ClubMembership>> SaveClubMembershipAsync(LorlaVel.VSFramework.OrderProcessing.ClubMembership membership,
            bool queueExceptions, bool createEntities, CancellationToken token)
        {
            var request = new SaveClubMembershipRequest(DeviceKey, membership, queueExceptions, createEntities);
            var response = await CallServiceAsync(token, async svc => await svc.SaveClubMembershipAsync(request).ConfigureAwait(false))
                .ConfigureAwait(false);
            // Async methods cannot have out parameters, so the problem reports arrive as a field
            // on the response object. The synchronous saves, by contrast, receive them through an
            // out argument.
            return new ValueOrProblems<BLEntity.ClubMembership>(response.SaveClubMembershipResult, response.problems);
        }

        public async Task<BLEntity.StoreInventory> LoadStoreInventoryAsync(int productId, bool allLocations, BLEntity.StoreInventory.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.LoadStoreInventoryAsync(DeviceKey, productId, allLocations, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        /// <summary>
        /// Turns a product lookup code into the service's integer product id. Whatever value the
        /// service returns for an unknown code is passed back unchanged, with no check made here.
        /// </summary>
        public async Task<int> ProductIdFromBusinessKeyAsync(string lookupCode, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.ProductIdFromBusinessKeyAsync(DeviceKey, lookupCode).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// The amount and quantity are decimals and are passed through without rounding. The
        /// customer entity flags control what is loaded on the suggested-discount result.
        /// </summary>
        public async Task<BLEntity.CustomerDiscounts> FindSuggestedDiscountsByAccountInfoAsync(string accountInfo, decimal amount,
            decimal quantity, BLEntity.Customer.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.FindSuggestedDiscountsByAccountInfoAsync(DeviceKey, accountInfo, amount, quantity, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        public async Task<IList<BLEntity.Store>> GetAllStoresAsync(BLEntity.Store.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllStoresAsync(DeviceKey, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        /// <summary>
        /// The store counterpart of ProductIdFromBusinessKeyAsync: it turns a store code into the
        /// store's integer id.
        /// </summary>
        public async Task<int> StoreIdFromBusinessKeyAsync(string storeCode, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.StoreIdFromBusinessKeyAsync(DeviceKey, storeCode).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// This is the synchronous save. Its options value is an int passed through unchanged,
        /// matching the async overload below.
        /// </summary>
        public ValueOrProblems<BLEntity.Customer> SaveCustomer(BLEntity.Customer customer, bool queueExceptions, bool createNeededEntities, int options)
        {
            // The lambda captures this local variable, so the out assignment made inside the
            // service call is visible here once CallService returns. If the call throws, the
            // wrapper rethrows the exception and the result is never built.
            List<BLEntity.ProblemReport> problems = null;
            var savedCustomer = CallService(svc => svc.SaveCustomer(DeviceKey, customer, queueExceptions, createNeededEntities, options, out problems));
            return new ValueOrProblems<BLEntity.Customer>(savedCustomer, problems);
        }

        public async Task<ValueOrProblems<BLEntity.Customer>> SaveCustomerAsync(BLEntity.Customer customer,
            bool queueExceptions, bool createNeededEntities, int options, CancellationToken token)
        {
            // The request is built before the wrapper is entered. The DeviceKey inside it is
            // therefore read when this line runs, not when the call is actually sent.
            var request = new SaveCustomerRequest(DeviceKey, customer, queueExceptions, createNeededEntities, options);
            var response = await CallServiceAsync(token, async svc => await svc.SaveCustomerAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new ValueOrProblems<BLEntity.Customer>(response.SaveCustomerResult, response.problems);
        }

        /// <summary>
        /// There are three customer loaders: by integer id, by Guid and by account number. Each
        /// calls a different service operation and shares the same entity flags parameter.
        /// </summary>
        public async Task<BLEntity.Customer> LoadCustomerByIdAsync(int id, BLEntity.Customer.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.LoadCustomerAsync(DeviceKey, id, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<BLEntity.Customer> LoadCustomerByUidAsync(Guid uid, BLEntity.Customer.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.LoadCustomerFromUidAsync(DeviceKey, uid, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<BLEntity.Customer> LoadCustomerByAccountNumberAsync(string accountNumber, BLEntity.Customer.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.LoadCustomerFromAccountNumberAsync(DeviceKey, accountNumber, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<List<BLEntity.SubscriberGroupMembership>> GetGroupMembershipByCustomerIdAsync(int id, BLEntity.SubscriberGroupMembership.Entities entities,
            CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllSubscriberGroupMembershipsByCustomerAsync(DeviceKey, id, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Same pattern as SaveCustomer: the result and the out problem list are combined into one
        /// ValueOrProblems for the caller.
        /// </summary>
        public ValueOrProblems<LorlaVel.VSFramework.OrderProcessing.SubscriberGroupMembership> SaveGroupMembership(LorlaVel.VSFramework.OrderProcessing.SubscriberGroupMembership membership, bool queueExceptions,
            bool createEntities)
        {
            List<BLEntity.ProblemReport> problems = null;
            var smg = CallService(svc => svc.SaveSubscriberGroupMembership(DeviceKey, membership, queueExceptions, createEntities, out problems));
            return new ValueOrProblems<BLEntity.SubscriberGroupMembership>(smg, problems);
        }

        public async Task<ValueOrProblems<BLEntity.SubscriberGroupMembership>> SaveGroupMembershipAsync(BLEntity.SubscriberGroupMembership membership, bool queueExceptions,
            bool createEntities, CancellationToken token)
        {
            // The async save sends a request object and reads both the saved membership and the
            // problems from the response, which together replace the out parameter used by the
            // synchronous version.
            var request = new SaveSubscriberGroupMembershipRequest(DeviceKey, membership, queueExceptions, createEntities);
            var response = await CallServiceAsync(token, async svc => await svc.SaveSubscriberGroupMembershipAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new ValueOrProblems<BLEntity.SubscriberGroupMembership>(response.SaveSubscriberGroupMembershipResult, response.problems);
        }

        public async Task<List<BLEntity.AlertNotification>> GetActiveAlertNotificationsAsync(int customerId, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetActiveAlertNotificationsAsync(DeviceKey, customerId).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Only a synchronous form exists here. It blocks the calling thread for the full length of
        /// the service round trip.
        /// </summary>
        public List<BLEntity.Coupon> GetAllActiveCouponsByChannel(BLEntity.Order.Channels channels, BLEntity.Coupon.Entities associatedEntities)
        {
            return CallService(svc => svc.GetAllActiveCouponsByChannel(DeviceKey, channels, associatedEntities));
        }

        public async Task<List<BLEntity.CustomerCoupon>> GetCouponsByCustomerUidAsync(Guid customerUid, BLEntity.Coupon.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetCouponsByCustomerUidAsync(DeviceKey, customerUid, associatedEntities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<List<BLEntity.VisitTransaction>> GetVisitTransactionsByCustomerId(int customerId, BLEntity.VisitTransaction.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetVisitTransactionsByCustomerAsync(DeviceKey, customerId, associatedEntities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<List<BLEntity.VisitTransaction>> GetVisitTransactionsByCustomerUid(Guid customerUid, BLEntity.VisitTransaction.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetVisitTransactionsByCustomerUidAsync(DeviceKey, customerUid, associatedEntities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Besides the active visit types, the response carries a default type code. Both are
        /// wrapped in VisitTypes so callers can preselect that default.
        /// </summary>
        public async Task<VisitTypes> GetActiveVisitTypesAsync(LorlaVel.VSFramework.OrderProcessing.VisitType.Entities associatedEntities, CustomerSignupPoints signupPoints, CancellationToken token)
        {
            var request = new GetActiveVisitTypesRequest() { clientKey = DeviceKey, associatedEntities = associatedEntities, signupPoints = signupPoints };
            var response = await CallServiceAsync(token, async svc => await svc.GetActiveVisitTypesAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new VisitTypes(response.GetActiveVisitTypesResult, response.defaultTypeCode);
        }

        public async Task<RecordVisitTransactionByAccountInfoResponse> RecordVisitTransaction(string accountInfo, string typeCode, CustomerSignupPoints signupSource, string externalUser, int quantity,
            BLEntity.Customer.Entities associatedEntities, CancellationToken token)
        {
            // Every field except externalId comes from the parameters or the device key;
            // externalId is fixed here rather than taken from the caller.
            var request = new RecordVisitTransactionByAccountInfoRequest()
            {
                clientKey = DeviceKey,
                accountInfo = accountInfo,
                visitTypeCode = typeCode,
                signupSource = signupSource,
                externalId = @"",
                externalUser = externalUser,
                quantity = quantity,
                associatedEntities = associatedEntities
            };
            // The raw response message is returned without unpacking, so callers read its result
            // and any problem fields themselves.
            return await CallServiceAsync(token, async svc => await svc.RecordVisitTransactionByAccountInfoAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Identifies the device by the configured key. TestDeviceKey below calls the same
        /// operation with a key that has not been saved yet.
        /// </summary>
        public BLEntity.Device GetCurrentDevice()
        {
            return CallService(svc => svc.GetCurrentDevice(DeviceKey));
        }

        public async Task<BLEntity.Device> GetCurrentDeviceAsync(CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetCurrentDeviceAsync(DeviceKey).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// The payment method is saved under the given storeId. Problems come back through the
        /// captured out variable, as in the other synchronous saves.
        /// </summary>
        public ValueOrProblems<BLEntity.PaymentMethod> SavePaymentMethod(int storeId, BLEntity.PaymentMethod method, bool queueExceptions, bool createEntities)
        {
            List<BLEntity.ProblemReport> problems = null;
            var pm = CallService(svc => svc.SavePaymentMethod(DeviceKey, storeId, method, queueExceptions, createEntities, out problems));
            return new ValueOrProblems<BLEntity.PaymentMethod>(pm, problems);
        }

        public async Task<ValueOrProblems<BLEntity.PaymentMethod>> SavePaymentMethodAsync(int storeId, BLEntity.PaymentMethod method, bool queueExceptions, bool createEntities, CancellationToken token)
        {
            var request = new SavePaymentMethodRequest(DeviceKey, storeId, method, queueExceptions, createEntities);
            var result = await CallServiceAsync(token, async svc => await svc.SavePaymentMethodAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new ValueOrProblems<BLEntity.PaymentMethod>(result.SavePaymentMethodResult, result.problems);
        }

        public List<BLEntity.Event> GetAllEvents(BLEntity.Event.Entities entities)
        {
            return CallService(svc => svc.GetAllEvents(DeviceKey, entities));
        }

        public async Task<IList<BLEntity.Event>> GetAllEventsAsync(BLEntity.Event.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllEventsAsync(DeviceKey, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// The event membership save follows the same result-plus-problems pairing used by every
        /// other save in this class.
        /// </summary>
        public ValueOrProblems<BLEntity.EventMembership> SaveEventMembership(BLEntity.EventMembership membership, bool queueExceptions, bool createEntities)
        {
            List<BLEntity.ProblemReport> problems = null;
            var newMembership = CallService(svc => svc.SaveEventMembership(DeviceKey, membership, queueExceptions, createEntities, out problems));
            return new ValueOrProblems<BLEntity.EventMembership>(newMembership, problems);
        }

        public async Task<ValueOrProblems<BLEntity.EventMembership>> SaveEventMembershipAsync(BLEntity.EventMembership membership, bool queueExceptions, bool createEntities, CancellationToken token)
        {
            var request = new SaveEventMembershipRequest(DeviceKey, membership, queueExceptions, createEntities);
            var response = await CallServiceAsync(token, async svc => await svc.SaveEventMembershipAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new ValueOrProblems<BLEntity.EventMembership>(response.SaveEventMembershipResult, response.problems);
        }

        public IList<BLEntity.Customer> GetAllCustomersByEmailAddress(string emailAddress, BLEntity.Customer.Entities entities)
        {
            return CallService(svc => svc.GetAllCustomersByEmailAddress(DeviceKey, emailAddress, entities));
        }

        public async Task<IList<BLEntity.Customer>> GetAllCustomersByEmailAddressAsync(string emailAddress, BLEntity.Customer.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllCustomersByEmailAddressAsync(DeviceKey, emailAddress, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// The void overload of CallService is chosen because the lambda has no value to return.
        /// Any return value the service operation has is discarded.
        /// </summary>
        public void DeleteGroupMembership(int id)
        {
            CallService(svc => svc.DeleteSubscriberGroupMembership(DeviceKey, id));
        }

        /// <summary>
        /// This uses the non-generic CallServiceAsync, so completion means only that the call
        /// finished or was cancelled; no value comes back.
        /// </summary>
        public async Task DeleteGroupMembershipAsync(int id, CancellationToken token)
        {
            await CallServiceAsync(token, async svc => await svc.DeleteSubscriberGroupMembershipAsync(DeviceKey, id).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public List<BLEntity.CityAndRegion> CustomerCityAndRegionFromPostalCode(string postalCode)
        {
            return CallService(svc => svc.CustomerCityAndRegionFromPostalCode(DeviceKey, postalCode));
        }

        public async Task<List<BLEntity.CityAndRegion>> CustomerCityAndRegionFromPostalCodeAsync(string postalCode, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.CustomerCityAndRegionFromPostalCodeAsync(DeviceKey, postalCode).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// The caller supplies the acknowledgement time rather than this method reading the clock.
        /// That time is sent exactly as given.
        /// </summary>
        public async Task<ValueOrProblems<bool>> AcknowledgeAlertNotificationAsync(int notificationId, string externalUser, DateTime utcNow, CancellationToken token)
        {
            var request = new AcknowledgeAlertNotificationRequest(DeviceKey, notificationId, externalUser, utcNow);
            var response = await CallServiceAsync(token, async svc => await svc.AcknowledgeAlertNotificationAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new ValueOrProblems<bool>(response.AcknowledgeAlertNotificationResult, response.problems);
        }

        public async Task<BLEntity.Coupon> LoadCouponByCodeAsync(string couponCode, BLEntity.Coupon.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.LoadCouponFromBusinessKeyAsync(DeviceKey, couponCode, associatedEntities).ConfigureAwait(false))
                .ConfigureAwait(false);
        }

        /// <summary>
        /// Returns the service's boolean outcome directly. A false result is not turned into an
        /// exception here.
        /// </summary>
        public bool RedeemCoupon(int id, int customerId, int quantity)
        {
            return CallService(svc => svc.RedeemCoupon(DeviceKey, id, customerId, quantity));
        }

        public async Task<bool> RedeemCouponAsync(int id, int customerId, int quantity, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.RedeemCouponAsync(DeviceKey, id, customerId, quantity).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public bool RedeemDiscount(int id, int customerId, int quantity)
        {
            return CallService(svc => svc.RedeemDiscount(DeviceKey, id, customerId, quantity));
        }

        public async Task<bool> RedeemDiscountAsync(int id, int customerId, int quantity, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.RedeemDiscountAsync(DeviceKey, id, customerId, quantity).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<BLEntity.GiftCardBalanceResponse> GiftCardBalanceAsync(string cardNumber, bool swiped, CancellationToken token)
        {
            // The swiped flag is sent next to the card number so the service can tell a swiped
            // card from a typed one. The response type comes directly from the service.
            var request = new GiftCardBalanceRequest { clientKey = DeviceKey, cardNumber = cardNumber, swiped = swiped };
            return await CallServiceAsync(token, async svc => await svc.GiftCardBalanceAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public void PickupPackage(int orderId, List<int> packageIdList, DateTime pickupDate, string comment, int locationId)
        {
            // The block body makes this lambda an Action, which selects the void CallService
            // overload.
            CallService(svc =>
            {
                svc.PickupPackage(DeviceKey, orderId, packageIdList, pickupDate, comment, locationId);
            });
        }

        public async Task PickupPackageAsync(int orderId, List<int> packageIdList, DateTime pickupDate, string comment, int locationId, CancellationToken token)
        {
            // The async lambda has no result, so the compiler treats it as a Func returning Task
            // and picks the non-generic CallServiceAsync.
            await CallServiceAsync(token, async svc =>
            {
                await svc.PickupPackageAsync(DeviceKey, orderId, packageIdList, pickupDate, comment, locationId).ConfigureAwait(false);
            }).ConfigureAwait(false);
        }
        public ValueOrProblems<BLEntity.ShippingAddress> SaveShippingAddress(BLEntity.ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, int saveOptions)
        {
            List<BLEntity.ProblemReport> problems = null;
            var address = CallService(svc => svc.SaveShippingAddress(DeviceKey, shippingAddress, queueExceptions, createEntities, saveOptions, out problems));
            return new ValueOrProblems<BLEntity.ShippingAddress>(address, problems);
        }

        public async Task<ValueOrProblems<BLEntity.ShippingAddress>> SaveShippingAddressAsync(BLEntity.ShippingAddress shippingAddress, bool queueExceptions,
            bool createEntities, int saveOptions, CancellationToken token)
        {
            var request = new SaveShippingAddressRequest(DeviceKey, shippingAddress, queueExceptions, createEntities, saveOptions);
            // Both the saved address and the problems are read from the same awaited response.
            var result = await CallServiceAsync(token, async svc => await svc.SaveShippingAddressAsync(request).ConfigureAwait(false)).ConfigureAwait(false);

            return new ValueOrProblems<BLEntity.ShippingAddress>(result.SaveShippingAddressResult, result.problems);
        }

        public IList<BLEntity.PaymentMethod> GetStorePaymentMethodsByCustomer(int storeId, int customerId, BLEntity.PaymentMethod.Entities entities)
        {
            return CallService(svc => svc.GetStorePaymentMethodsByCustomer(DeviceKey, storeId, customerId, entities));
        }

        public async Task<IList<BLEntity.PaymentMethod>> GetStorePaymentMethodsByCustomerAsync(int storeId, int customerId, BLEntity.PaymentMethod.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetStorePaymentMethodsByCustomerAsync(DeviceKey, storeId, customerId, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public BLEntity.Order LoadOrder(int orderId, BLEntity.Order.Entities entities)
        {
            return CallService(svc => svc.LoadOrder(DeviceKey, orderId, entities));
        }

        public async Task<BLEntity.Order> LoadOrderAsync(int orderId, BLEntity.Order.Entities entities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.LoadOrderAsync(DeviceKey, orderId, entities).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// This is the synchronous order processing call. Its boolean outcome and problem list are
        /// returned together; the async version below gets the same data from a response object.
        /// </summary>
        public ValueOrProblems<bool> ProcessOrder(int id)
        {
            List<BLEntity.ProblemReport> problems = null;
            var proccessedOrder = CallService(svc => svc.ProcessOrder(DeviceKey, id, out problems));
            return new ValueOrProblems<bool>(proccessedOrder, problems);
        }

        /// <summary>
        /// The reason code is passed as given. The boolean result is returned as is, with no
        /// problem list because this operation provides none.
        /// </summary>
        public bool CancelOrder(int orderId, string reasonCode)
        {
            return CallService(svc => svc.CancelOrder(DeviceKey, orderId, reasonCode));
        }

        /// <summary>
        /// The order and its accompanying info are submitted in one call. Problems come back
        /// through the captured out variable, alongside the order the service returns.
        /// </summary>
        public ValueOrProblems<BLEntity.Order> SubmitOrderWithInfo(LorlaVel.VSFramework.OrderProcessing.Order order, LorlaVel.VSFramework.OrderProcessing.OrderInfo info, bool queueExceptions, bool createdNeededEntities)
        {
            List<BLEntity.ProblemReport> problems = null;
            var processedOrder = CallService(svc => svc.SubmitOrderWithInfo(DeviceKey, order, info, queueExceptions, createdNeededEntities, out problems));
            return new ValueOrProblems<BLEntity.Order>(processedOrder, problems);
        }

        public async Task<ValueOrProblems<bool>> ProcessOrderAsync(int id, CancellationToken token)
        {
            var request = new ProcessOrderRequest(DeviceKey, id);
            var response = await CallServiceAsync(token, async svc => await svc.ProcessOrderAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new ValueOrProblems<bool>(response.ProcessOrderResult, response.problems);
        }

        public List<BLEntity.QuantityLimit> GetCustomerQuantityLimits(int customerId, List<string> codesList)
        {
            return CallService(svc => svc.GetCustomerQuantityLimits(DeviceKey, customerId, codesList));
        }

        /// <summary>
        /// The verification date is nullable and is passed through unchanged. Both the method and
        /// verifiedBy are recorded by the service, not here.
        /// </summary>
        public ValueOrProblems<bool> CustomerAgeVerified(int customerId, BLEntity.Customer.AgeVerificationMethod method,
            string verifiedBy, DateTime? verificationDate)
        {
            List<BLEntity.ProblemReport> problems = null;
            var result = CallService(svc => svc.CustomerAgeVerified(DeviceKey, customerId, method, verifiedBy,
                verificationDate, out problems));
            return new ValueOrProblems<bool>(result, problems);
        }

        /// <summary>
        /// This is fire-and-forget from the caller's point of view, but it still blocks until the
        /// call completes. Any failure is rethrown to the caller.
        /// </summary>
        public void AddCustomerNote(int customerId, BLEntity.CustomerNote note)
        {
            CallService(svc => svc.AddCustomerNote(DeviceKey, customerId, note));
        }

        public async Task AddCustomerNoteAsync(int customerId, BLEntity.CustomerNote note, CancellationToken token)
        {
            await CallServiceAsync(token, async svc => await svc.AddCustomerNoteAsync(DeviceKey, customerId, note).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public void DeleteShippingAddress(int id)
        {
            CallService(svc => svc.DeleteShippingAddress(DeviceKey, id));
        }

        public async Task DeleteShippingAddressAsync(int id, CancellationToken token)
        {
            await CallServiceAsync(token, async svc => await svc.DeleteShippingAddressAsync(DeviceKey, id).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Only the address id is sent. Which customer the address belongs to is resolved by the
        /// service.
        /// </summary>
        public bool MakeShippingAddressPrimary(int addressId)
        {
            return CallService(svc => svc.MakeShippingAddressPrimary(DeviceKey, addressId));
        }

        public bool MarkCustomerCouponUsed(int id)
        {
            return CallService(svc => svc.MarkCustomerCouponUsed(DeviceKey, id));
        }

        public async Task<bool> MarkCustomerCouponUsedAsync(int id, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.MarkCustomerCouponUsedAsync(DeviceKey, id).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<IList<FrequentBuyerProductBalance>> GetFrequentBuyerProductBalancesAsync(int customerId, int programId, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetFrequentBuyerProductBalancesAsync(DeviceKey, customerId, programId).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Looks up a return by the external id within the given store and returns the service's
        /// object unchanged.
        /// </summary>
        public async Task<TransactionReturn> GetTransactionReturnFromExternalKeyAsync(int storeId, string externalId, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetTransactionReturnFromExternalKeyAsync(DeviceKey, storeId, externalId).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<BLEntity.GiftCardActivateResponse> GiftCardActivateAsync(int customerId, string cardNumber, bool swiped, int orderId, decimal amount, CancellationToken token)
        {
            // The activate, credit and charge operations all build the same kind of request from
            // customer, card, swipe flag, order and amount. Only the service operation differs
            // between them.
            var request = new GiftCardActivateRequest(DeviceKey, customerId, cardNumber, swiped, orderId, amount);
            return await CallServiceAsync(token, async svc => await svc.GiftCardActivateAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<BLEntity.GiftCardCreditResponse> GiftCardCreditAsync(int customerId, string cardNumber, bool swiped, int orderId, decimal amount, CancellationToken token)
        {
            var request = new GiftCardCreditRequest(DeviceKey, customerId, cardNumber, swiped, orderId, amount);
            return await CallServiceAsync(token, async svc => await svc.GiftCardCreditAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<BLEntity.GiftCardChargeResponse> GiftCardChargeAsync(int customerId, string cardNumber, bool swiped, int orderId, decimal amount, CancellationToken token)
        {
            var request = new GiftCardChargeRequest(DeviceKey, customerId, cardNumber, swiped, orderId, amount);
            return await CallServiceAsync(token, async svc => await svc.GiftCardChargeAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public ValueOrProblems<BLEntity.Transaction> SubmitTransactionWithBalances(BLEntity.Transaction transaction, List<LoyaltyBalance> loyaltyBalances, bool localCustomer, bool queueExceptions, bool createNeededEntities)
        {
            List<BLEntity.ProblemReport> problems = null;
            // The loyalty balances list and the localCustomer flag are sent with the transaction,
            // and the outcome is returned as the saved transaction plus problems.
            var results = CallService(svc => svc.SubmitTransactionWithBalances(DeviceKey, transaction, loyaltyBalances, localCustomer, queueExceptions, createNeededEntities, out problems));
            return new ValueOrProblems<BLEntity.Transaction>(results, problems);
        }
        public ValueOrProblems<bool> LoyaltyTenderCapture(int customerId, decimal amount)
        {
            List<BLEntity.ProblemReport> problems = null;
            // The order and balance arguments are always sent as 0 by this member and its three
            // loyalty siblings; callers cannot supply them.
            const int order = 0;
            const int balance = 0;
            var result = CallService(svc => svc.LoyaltyTenderCapture(DeviceKey, customerId, amount, order, balance, out problems));
            return new ValueOrProblems<bool>(result, problems);
        }

        public async Task<LoyaltyTenderCaptureByUidResponse> LoyaltyTenderCaptureByUidAsync(Guid customerUid, decimal amount, CancellationToken token)
        {
            const int order = 0;
            const int balance = 0;
            // The Uid variant returns the raw response message instead of ValueOrProblems, so
            // callers unpack its result and problems themselves.
            var request = new LoyaltyTenderCaptureByUidRequest(DeviceKey, customerUid, amount, order, balance);
            return await CallServiceAsync(token, async svc => await svc.LoyaltyTenderCaptureByUidAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public ValueOrProblems<bool> LoyaltyTenderCredit(int customerId, decimal amount)
        {
            List<BLEntity.ProblemReport> problems = null;
            const int order = 0;
            const int balance = 0;
            var result = CallService(svc => svc.LoyaltyTenderCredit(DeviceKey, customerId, amount, order, balance, out problems));
            return new ValueOrProblems<bool>(result, problems);
        }

        /// <summary>
        /// Mirrors LoyaltyTenderCaptureByUidAsync, but calls the credit operation with the same
        /// fixed zeros.
        /// </summary>
        public async Task<LoyaltyTenderCreditByUidResponse> LoyaltyTenderCreditByUidAsync(Guid customerUid, decimal amount, CancellationToken token)
        {
            const int order = 0;
            const int balance = 0;
            var request = new LoyaltyTenderCreditByUidRequest(DeviceKey, customerUid, amount, order, balance);
            return await CallServiceAsync(token, async svc => await svc.LoyaltyTenderCreditByUidAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
        }

        public async Task<ValueOrProblems<BLEntity.Customer>> QuickSignupAsync(BLEntity.Customer customer, string cashierCode,
            BLEntity.CustomerSignupPoints signupPoint, BLEntity.Customer.Entities loadEntities, IEnumerable<int> groupsToJoin, CancellationToken token)
        {
            // groupsToJoin is copied with ToList while the request is built. A null sequence
            // therefore throws here before any client is created, and an empty one sends an empty
            // list.
            var request = new QuickSignupRequest
            {
                clientKey = DeviceKey,
                searchCustomer = customer,
                cashierCode = cashierCode,
                signupSource = signupPoint,
                associatedEntities = loadEntities,
                groupsToJoin = groupsToJoin.ToList(),
            };
            var response = await CallServiceAsync(token, async svc => await svc.QuickSignupAsync(request).ConfigureAwait(false)).ConfigureAwait(false);
            return new ValueOrProblems<BLEntity.Customer>(response.QuickSignupResult, response.problems);

        }
        public async Task<List<QuickSearchCustomer>> QuickSearchCustomerAsync(string searchCriteria, int maxRows, CancellationToken token)
        {
            // The search text and the row cap go to the service unchanged. The exact-match variant
            // below uses a different service operation with the same arguments.
            var customer = await CallServiceAsync(token, async svc => await svc.QuickCustomerSearchAsync(DeviceKey, searchCriteria, maxRows).ConfigureAwait(false)).ConfigureAwait(false);
            return customer;
        }

        public async Task<List<QuickSearchCustomer>> QuickSearchCustomerExactAsync(string searchCriteria, int maxRows, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.QuickCustomerSearchExactAsync(DeviceKey, searchCriteria, maxRows).ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Unlike the quick searches, this takes a structured restriction and entity flags and
        /// returns full customer entities.
        /// </summary>
        public async Task<List<BLEntity.Customer>> SearchCustomerAsync(BLEntity.SearchRestriction restriction, int maxRows, BLEntity.Customer.Entities assocatedEntities, CancellationToken token)
        {
            var customer = await CallServiceAsync(token, async svc => await svc.CustomerSearchAsync(DeviceKey, restriction, maxRows, assocatedEntities).ConfigureAwait(false)).ConfigureAwait(false);
            return customer;
        }

        public List<BLEntity.ShippingOptions> GetShippingOptionsByLocation(int customerId, List<BLEntity.OrderPackage> packages, List<BLEntity.OrderLine> lines, bool webOrder, bool shipToLocation)
        {
            // The service operation is named GetShippingPricesByLocation, although this member's
            // name says options. Packages and lines are sent as the caller's lists.
            return CallService(svc => svc.GetShippingPricesByLocation(DeviceKey, customerId, packages, lines, webOrder, shipToLocation));
        }

        public BLEntity.Store LoadStore(int storeId, BLEntity.Store.Entities locations)
        {
            return CallService(svc => svc.LoadStore(DeviceKey, storeId, locations));
        }

        public StoreLocations GetLocationsByStore(int storeId, BLEntity.Location.Entities associatedEntities)
        {
            // These start at 0 and are overwritten through the out parameters during the call. The
            // lambda captures them, so the values the service assigns are the ones wrapped below.
            int shippingDefaultId = 0;
            int pickupDefaultId = 0;
            var locations = CallService(svc => svc.GetAllLocationsByStore(DeviceKey, storeId, associatedEntities, out shippingDefaultId, out pickupDefaultId));
            return new StoreLocations(locations, shippingDefaultId, pickupDefaultId);
        }
        /// <summary>
        /// The country and state lists each have a synchronous and an async form, and both call the
        /// matching service operations.
        /// </summary>
        public IList<BLEntity.Country> GetCountryList(BLEntity.Country.Entities associatedEntities)
        {
            return CallService(svc => svc.GetAllCountries(DeviceKey, associatedEntities));
        }

        public async Task<IList<BLEntity.Country>> GetCountryListAsync(BLEntity.Country.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllCountriesAsync(DeviceKey, associatedEntities)
                .ConfigureAwait(false)).ConfigureAwait(false);
        }

        public IList<BLEntity.State> GetStateList(BLEntity.State.Entities associatedEntities)
        {
            return CallService(svc => svc.GetAllStates(DeviceKey, associatedEntities));
        }

        public async Task<IList<BLEntity.State>> GetStateListAsync(BLEntity.State.Entities associatedEntities, CancellationToken token)
        {
            return await CallServiceAsync(token, async svc => await svc.GetAllStatesAsync(DeviceKey, associatedEntities)
                .ConfigureAwait(false)).ConfigureAwait(false);
        }

        /// <summary>
        /// Checks the deviceKey argument instead of the stored DeviceKey, so a key can be tested
        /// before it becomes the setting. The URL, however, still comes from the current settings.
        /// The check is synchronous and blocks the calling thread while both calls run.
        /// </summary>
        public bool TestDeviceKey(IWin32Window parentWindow, string deviceKey)
        {
            try
            {
                // The first check is whether the service will load the client for this key.
                // Loading with no extra entities keeps the check small. A null result is reported
                // as a rejected key.
                var client = CallService(svc => svc.LoadClient(deviceKey, LorlaVel.VSFramework.OrderProcessing.Client.Entities.None));
                if (client == null)
                {
                    MessageBox.Show(parentWindow, @"This device key was not accepted.", @"Retail POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return false;
                }
                // The second call gets its own fresh client. It runs only if the first call
                // succeeded, and a null device means the key was accepted but no device is
                // registered for it.
                var deviceResult = CallService(svc => svc.GetCurrentDevice(deviceKey));
                if (deviceResult == null)
                {
                    MessageBox.Show(parentWindow, @"Device was not found in director.", @"Retail POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                    return false;
                }
                // On success the device's Title is shown to the user and true is returned.
                MessageBox.Show(parentWindow, $@"Device {deviceResult.Title} was found.", @"Retail POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return true;
            }
            catch (Exception)
            {
                // Every exception, including network or endpoint failures, is reported with the
                // same rejected-key message. The user therefore cannot tell a bad key from an
                // unreachable service.
                MessageBox.Show(parentWindow, @"This device key was not accepted.", @"Retail POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// Service wrapper to ensure proper Service Factory Creation and exception handling on the
        /// service</summary>
        private T CallService<T>(Func<OrderProcessingClient, T> serviceCall)
        {
            // The factory runs outside the try block. An exception while building the client
            // propagates directly, and no Abort is attempted.
            var svc = _serviceFactory();
            try
            {
                var result = serviceCall(svc);
                // Close sits inside the try, so if closing itself throws, the catch still aborts
                // the client and rethrows the exception.
                svc.Close();
                return result;
            }
            catch (Exception)
            {
                // Abort tears the channel down without a graceful close. The bare throw keeps the
                // original exception and its stack trace for the caller.
                svc.Abort();
                throw;
            }
        }

        /// <summary>
        /// Service void wrapper to ensure proper Service Factory Creation and exception handling on the
        /// service</summary>
        private void CallService(Action<OrderProcessingClient> serviceCall)
        {
            // Identical to the generic wrapper except that there is no value to return. The same
            // Close-on-success and Abort-on-failure rules apply.
            var svc = _serviceFactory();
            try
            {
                serviceCall(svc);
                svc.Close();
            }
            catch (Exception)
            {
                svc.Abort();
                throw;
            }
        }

        /// <summary>
        /// Service wrapper to ensure proper Service Factory Creation and exception handling on the
        /// service</summary>
        private async Task<T> CallServiceAsync<T>(CancellationToken cancelToken, Func<OrderProcessingClient, Task<T>> serviceCall)
        {
            var svc = _serviceFactory();
            try
            {
                // The capacity of two covers the response task plus the optional cancellation
                // task.
                var tasks = new List<Task>(2);
                var responseTask = serviceCall(svc);
                tasks.Add(responseTask);
                // A default token equals CancellationToken.None, so callers that pass default add
                // no cancellation task, and the wait ends only when the service call completes or
                // faults.
                if (cancelToken != CancellationToken.None)
                {
                    tasks.Add(TaskFromCancelToken(cancelToken));
                }
                // WhenAny does not throw even when the winning task faulted or was cancelled. The
                // outcome is decided by the identity check below.
                var completedTask = await Task.WhenAny(tasks).ConfigureAwait(false);
                // Close runs whichever task won. If the cancellation task won, the service call
                // may still be outstanding when the client is closed.
                svc.Close();
                if (completedTask == responseTask)
                {
                    // Awaiting the finished response task returns its value. If the call faulted,
                    // this rethrows the fault, which the catch then handles by aborting.
                    return await responseTask.ConfigureAwait(false);
                }
                // This is reached only when the cancellation task won. The exception passes
                // through the catch below, so Abort also runs after the Close above.
                throw new OperationCanceledException(cancelToken);
            }
            catch (Exception)
            {
                svc.Abort();
                throw;
            }
        }

        /// <summary>
        /// Service wrapper to ensure proper Service Factory Creation and exception handling on the
        /// service</summary>
        private async Task CallServiceAsync(CancellationToken cancelToken, Func<OrderProcessingClient, Task> serviceCall)
        {
            // The same race-and-close logic as the generic version, used for service operations
            // that return no value.
            var svc = _serviceFactory();
            try
            {
                var tasks = new List<Task>(2);
                var responseTask = serviceCall(svc);
                tasks.Add(responseTask);
                if (cancelToken != CancellationToken.None)
                {
                    tasks.Add(TaskFromCancelToken(cancelToken));
                }
                var completedTask = await Task.WhenAny(tasks).ConfigureAwait(false);
                svc.Close();
                if (completedTask == responseTask)
                {
                    // Awaiting here surfaces any exception from the completed call, so failures
                    // are not silently dropped.
                    await responseTask.ConfigureAwait(false);
                    return;
                }
                throw new OperationCanceledException(cancelToken);
            }
            catch (Exception)
            {
                svc.Abort();
                throw;
            }
        }

        /// <summary>
        /// Returns a task that becomes cancelled when the token fires. If the token never fires,
        /// the task never completes, so in that case only the service call can finish the race.
        /// </summary>
        private static Task TaskFromCancelToken(CancellationToken token)
        {
            var tcs = new TaskCompletionSource<bool>();
            // TrySetCanceled is used because the task's state only needs setting once. If the
            // token is already cancelled, Register runs the callback immediately, so the task is
            // cancelled before WhenAny sees it.
            token.Register(() => tcs.TrySetCanceled());
            return tcs.Task;
        }
    }
}
