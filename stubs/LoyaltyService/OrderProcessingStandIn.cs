// Stand-in for the hosted order-processing service (see README): the operations of
// LorlaVel.VSFramework.OrderProcessing.IOrderProcessing over OrderProcessingState. Every call names a
// device key the service knows (else it faults); saves answer problem reports for what they refuse.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using LorlaVel.VSFramework.OrderProcessing;
using OP = LorlaVel.VSFramework.OrderProcessing;

namespace LoyaltyService
{
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple, IncludeExceptionDetailInFaults = true)]
    public partial class OrderProcessingStandIn : IOrderProcessing
    {
        /// <summary>
        /// Serves the order-processing operations from an OrderProcessingState and answers with
        /// deep copies, so callers never hold stored objects. Most operations go through Do, which
        /// takes the single lock, finds the device by its key and throws a FaultException when the
        /// key is null or unknown; LoadClient instead returns null for such a key. Lookups by code
        /// return 0 or null when nothing matches, and several entity-selection arguments are not
        /// read.
        /// </summary>
        private readonly OrderProcessingState _state;
        private readonly object _lock = new object();

        public OrderProcessingStandIn(OrderProcessingState state)
        {
            _state = state;
        }

        private OrderProcessingSeed Data => _state.Data;

        private static T Copy<T>(T value) where T : class => OrderProcessingState.Copy(value);

        private static List<T> CopyAll<T>(IEnumerable<T> values) where T : class => values.Select(Copy).ToList();

        private static ProblemReport Problem(string key, string message) => new ProblemReport { Key = key, Target = key, Message = message };

        /// <summary>Runs an operation for a known device, under the state's lock.</summary>
        private T Do<T>(string clientKey, Func<Device, T> operation)
        {
            lock (_lock)
            {
                if (clientKey == null || !_state.DevicesByKey.TryGetValue(clientKey, out var device))
                    throw new FaultException("The client key is not valid.");
                return operation(device);
            }
        }

        private void Do(string clientKey, Action<Device> operation) => Do(clientKey, d => { operation(d); return true; });

        // ---- device, client, stores, reference data ----

        public DeviceRegistration RegisterDevice(string clientKey, string version, string registerNumber) => Do(clientKey, device =>
        {
            _state.Registrations.RemoveAll(r => r.DeviceId == device.Id);
            var registration = new DeviceRegistration { DeviceId = device.Id, Version = version, RegisterNumber = registerNumber };
            _state.Registrations.Add(registration);
            return Copy(registration);
        });

        public Client LoadClient(string clientKey, Client.Entities entities)
        {
            lock (_lock)
                return clientKey != null && _state.DevicesByKey.ContainsKey(clientKey) ? Copy(Data.Client) : null;
        }

        public Device GetCurrentDevice(string clientKey) => Do(clientKey, device => Copy(device));

        public void GetCurrentDeviceInfo(string clientKey, out int tenantId, out int deviceProfileId, out int deviceId)
        {
            var device = Do(clientKey, d => d);
            tenantId = Data.TenantId;
            deviceProfileId = Data.DeviceProfileId;
            deviceId = device.Id;
        }

        private Store StoreWith(Store store, Store.Entities entities)
        {
            var copy = Copy(store);
            copy.Locations = (entities & Store.Entities.Locations) != 0 ? CopyAll(Data.Locations.Where(l => l.StoreId == store.Id)) : null;
            return copy;
        }

        public List<Store> GetAllStores(string clientKey, Store.Entities associatedEntities) =>
            Do(clientKey, d => Data.Stores.Select(s => StoreWith(s, associatedEntities)).ToList());

        public Store LoadStore(string clientKey, int storeId, Store.Entities associatedEntities) => Do(clientKey, d =>
        {
            var store = Data.Stores.FirstOrDefault(s => s.Id == storeId);
            return store == null ? null : StoreWith(store, associatedEntities);
        });

        public int StoreIdFromBusinessKey(string clientKey, string storeCode) =>
            Do(clientKey, d => Data.Stores.FirstOrDefault(s => string.Equals(s.Code, storeCode, StringComparison.OrdinalIgnoreCase))?.Id ?? 0);

        public List<Location> GetPickupLocations(string clientKey, int storeId, Location.Entities entities) =>
            Do(clientKey, d => CopyAll(Data.Locations.Where(l => l.StoreId == storeId && l.IsPickup)));

        public List<Location> GetAllLocationsByStore(string clientKey, int storeId, Location.Entities associatedEntities, out int shippingDefaultId, out int pickupDefaultId)
        {
            var store = Do(clientKey, d => Data.Stores.FirstOrDefault(s => s.Id == storeId));
            shippingDefaultId = store?.DefaultShippingLocationId ?? 0;
            pickupDefaultId = store?.DefaultPickupLocationId ?? 0;
            return Do(clientKey, d => CopyAll(Data.Locations.Where(l => l.StoreId == storeId)));
        }

        public List<Country> GetAllCountries(string clientKey, Country.Entities associatedEntities) => Do(clientKey, d => CopyAll(Data.Countries));

        public List<State> GetAllStates(string clientKey, State.Entities associatedEntities) => Do(clientKey, d => CopyAll(Data.States));

        public List<CityAndRegion> CustomerCityAndRegionFromPostalCode(string clientKey, string postalCode) => Do(clientKey, d =>
            Data.PostalCodes.Where(p => string.Equals(p.PostalCode, postalCode?.Trim(), StringComparison.OrdinalIgnoreCase))
                .Select(p => new CityAndRegion { City = p.City, Region = p.Region, Country = p.Country }).ToList());

        public int ProductIdFromBusinessKey(string clientKey, string lookupCode) =>
            Do(clientKey, d => Data.Products.FirstOrDefault(p => string.Equals(p.LookupCode, lookupCode, StringComparison.OrdinalIgnoreCase))?.Id ?? 0);

        public StoreInventory LoadStoreInventory(string clientKey, int productId, bool allLocations, StoreInventory.Entities associatedEntities) => Do(clientKey, device =>
        {
            var product = Data.Products.FirstOrDefault(p => p.Id == productId);
            if (product == null) return null;
            var quantity = allLocations ? product.OnHand.Values.Sum() : (product.OnHand.TryGetValue(device.StoreId, out var q) ? q : 0);
            return new StoreInventory { ProductId = productId, Quantity = quantity };
        });
    }
}
