// Stand-in for the hosted order-processing service (see README): its state, held in memory. It starts from
// the "OrderProcessing" section of the seed file (client, stores, locations, reference data, customers,
// clubs, groups, events, coupons, discounts, visit types, gift cards, shipping services) and the devices of
// its "Devices" section, and changes only through what the clients send.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using LorlaVel.VSFramework.OrderProcessing;
using OP = LorlaVel.VSFramework.OrderProcessing;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace LoyaltyService
{
    /// <summary>
    /// Builds the in-memory state from a seed JSON file. Load reads the "OrderProcessing" section
    /// into OrderProcessingSeed, keeping the defaults when there is no file or no section. It adds
    /// a seed device for each "Devices" entry whose key is not yet listed, then makes one Device
    /// per seed device, tied to the store with the matching code or else the first store. Customers
    /// without a Uid get one, and their notes move into Notes under their id. Seeded sales get the
    /// customer's Uid and account number, plus ids and Uids. NextId counts up from 1000, or from
    /// one past the highest seeded customer, address, payment, membership, alert or customer-coupon
    /// id. Reserve pushes it past ids given elsewhere, and Copy deep-copies through
    /// DataContractSerializer.
    /// </summary>
    public class OrderProcessingSeedDevice
    {
        public int Id { get; set; }
        public string DeviceKey { get; set; }
        public string Title { get; set; }
        public string StoreCode { get; set; }
    }

    public class OrderProcessingPostalCode
    {
        public string PostalCode { get; set; }
        public string City { get; set; }
        public string Region { get; set; }
        public string Country { get; set; }
    }

    public class OrderProcessingProduct
    {
        public int Id { get; set; }
        public string LookupCode { get; set; }
        /// <summary>Quantity on hand per store id.</summary>
        public Dictionary<int, decimal> OnHand { get; set; } = new Dictionary<int, decimal>();
    }

    public class OrderProcessingGiftCard
    {
        public string CardNumber { get; set; }
        public decimal Balance { get; set; }
        public bool Active { get; set; }
    }

    public class OrderProcessingShippingService
    {
        public string Name { get; set; }
        public string ShippingCarrier { get; set; }
        public decimal BaseCharge { get; set; }
        public decimal ChargePerUnit { get; set; }
    }

    public class OrderProcessingProductBalance
    {
        public Guid ProductUid { get; set; }
        public string ProductCode { get; set; }
        public string ProductName { get; set; }
        public decimal Quantity { get; set; }
        public int CustomerId { get; set; }
        public int ProgramId { get; set; }
    }

    public class OrderProcessingProgramBalance : FrequentBuyerProgramBalance
    {
        public int CustomerId { get; set; }
    }

    public class OrderProcessingQuantityLimit
    {
        public string Code { get; set; }
        public decimal Limit { get; set; }
    }

    /// <summary>The "OrderProcessing" section of the seed file.</summary>
    public class OrderProcessingSeed
    {
        public Client Client { get; set; } = new Client { Id = 1, Name = "lorlaVel" };
        public int TenantId { get; set; } = 1;
        public int DeviceProfileId { get; set; } = 1;
        public List<OrderProcessingSeedDevice> Devices { get; set; } = new List<OrderProcessingSeedDevice>();
        public List<Store> Stores { get; set; } = new List<Store>();
        public List<Location> Locations { get; set; } = new List<Location>();
        public List<Country> Countries { get; set; } = new List<Country>();
        public List<State> States { get; set; } = new List<State>();
        public List<OrderProcessingPostalCode> PostalCodes { get; set; } = new List<OrderProcessingPostalCode>();
        public List<OrderProcessingProduct> Products { get; set; } = new List<OrderProcessingProduct>();
        public List<Customer> Customers { get; set; } = new List<Customer>();
        public List<ShippingAddress> ShippingAddresses { get; set; } = new List<ShippingAddress>();
        public List<PaymentMethod> PaymentMethods { get; set; } = new List<PaymentMethod>();
        public List<Club> Clubs { get; set; } = new List<Club>();
        public List<Event> Events { get; set; } = new List<Event>();
        public List<SubscriberGroup> SubscriberGroups { get; set; } = new List<SubscriberGroup>();
        public List<SubscriberGroupMembership> GroupMemberships { get; set; } = new List<SubscriberGroupMembership>();
        public List<AlertNotification> AlertNotifications { get; set; } = new List<AlertNotification>();
        public List<Coupon> Coupons { get; set; } = new List<Coupon>();
        public List<CustomerCoupon> CustomerCoupons { get; set; } = new List<CustomerCoupon>();
        public List<OP.DiscountRule> DiscountRules { get; set; } = new List<OP.DiscountRule>();
        public List<VisitType> VisitTypes { get; set; } = new List<VisitType>();
        public string DefaultVisitTypeCode { get; set; }
        public List<OrderProcessingGiftCard> GiftCards { get; set; } = new List<OrderProcessingGiftCard>();
        public List<OrderProcessingShippingService> ShippingServices { get; set; } = new List<OrderProcessingShippingService>();
        public List<OrderProcessingQuantityLimit> QuantityLimits { get; set; } = new List<OrderProcessingQuantityLimit>();
        public List<OrderProcessingProgramBalance> ProgramBalances { get; set; } = new List<OrderProcessingProgramBalance>();
        public List<OrderProcessingProductBalance> ProductBalances { get; set; } = new List<OrderProcessingProductBalance>();
        /// <summary>Sales other stores' POS submitted before this one started (to take back with a multi-store return).</summary>
        public List<Transaction> Transactions { get; set; } = new List<Transaction>();
    }

    public class OrderProcessingState
    {
        private int _nextId = 1000;

        public OrderProcessingSeed Data { get; private set; }
        public List<Device> Devices { get; } = new List<Device>();
        public Dictionary<string, Device> DevicesByKey { get; } = new Dictionary<string, Device>(StringComparer.OrdinalIgnoreCase);
        public List<DeviceRegistration> Registrations { get; } = new List<DeviceRegistration>();
        public List<CustomerNote> Notes { get; } = new List<CustomerNote>();
        public List<ClubMembership> ClubMemberships { get; } = new List<ClubMembership>();
        public List<EventMembership> EventMemberships { get; } = new List<EventMembership>();
        public List<VisitTransaction> VisitTransactions { get; } = new List<VisitTransaction>();
        public List<Order> Orders { get; } = new List<Order>();
        public List<Transaction> Transactions { get; } = new List<Transaction>();

        public static OrderProcessingState Load(string seedFile)
        {
            var state = new OrderProcessingState { Data = new OrderProcessingSeed() };
            if (seedFile != null)
            {
                var root = JObject.Parse(File.ReadAllText(seedFile));
                if (root["OrderProcessing"] is JObject section)
                    state.Data = section.ToObject<OrderProcessingSeed>();
                // The devices the loyalty services know are the devices this service knows, by the same key.
                foreach (var device in (root["Devices"] as JArray) ?? new JArray())
                {
                    var key = (string)device["DeviceKey"];
                    if (key != null && state.Data.Devices.All(d => !string.Equals(d.DeviceKey, key, StringComparison.OrdinalIgnoreCase)))
                        state.Data.Devices.Add(new OrderProcessingSeedDevice
                        {
                            DeviceKey = key,
                            Title = (string)device["Profile"]?["DeviceCode"] ?? key,
                            StoreCode = (string)device["Profile"]?["StoreCode"]
                        });
                }
            }

            foreach (var seed in state.Data.Devices)
            {
                var store = state.Data.Stores.FirstOrDefault(s => s.Code == seed.StoreCode) ?? state.Data.Stores.FirstOrDefault();
                var device = new Device { Id = seed.Id != 0 ? seed.Id : state.NextId(), Title = seed.Title, StoreId = store?.Id ?? 0, Store = store };
                state.Devices.Add(device);
                state.DevicesByKey[seed.DeviceKey] = device;
            }
            foreach (var customer in state.Data.Customers)
            {
                if (customer.Uid == Guid.Empty) customer.Uid = Guid.NewGuid();
                if (customer.Notes != null) state.Notes.AddRange(customer.Notes.Select(n => { n.CustomerId = customer.Id; return n; }));
                customer.Notes = null;
            }
            var ids = state.Data.Customers.Select(c => c.Id).Concat(state.Data.ShippingAddresses.Select(a => a.Id)).Concat(state.Data.PaymentMethods.Select(p => p.Id))
                .Concat(state.Data.GroupMemberships.Select(m => m.Id)).Concat(state.Data.AlertNotifications.Select(a => a.Id)).Concat(state.Data.CustomerCoupons.Select(c => c.Id));
            state._nextId = Math.Max(state._nextId, ids.DefaultIfEmpty(0).Max() + 1);
            foreach (var sale in state.Data.Transactions)
            {
                var customer = state.Data.Customers.FirstOrDefault(c => c.Id == sale.CustomerId);
                sale.CustomerUid = customer?.Uid ?? Guid.Empty;
                sale.AccountNumber = customer?.AccountNumber;
                if (sale.Id == 0) sale.Id = state.NextId();
                state.Identify(sale);
                state.Transactions.Add(sale);
            }
            return state;
        }

        public int NextId() => _nextId++;

        /// <summary>Gives the transaction and its lines the Uids, and the lines the ids, they lack.</summary>
        public void Identify(Transaction transaction)
        {
            if (transaction.Uid == Guid.Empty) transaction.Uid = Guid.NewGuid();
            foreach (var line in transaction.TransactionLines ?? new List<TransactionLine>())
            {
                if (line.Id == 0) line.Id = NextId();
                if (line.Uid == Guid.Empty) line.Uid = Guid.NewGuid();
            }
        }

        /// <summary>Keeps an id given elsewhere from being handed out again.</summary>
        public int Reserve(int id)
        {
            _nextId = Math.Max(_nextId, id + 1);
            return id;
        }

        /// <summary>A deep copy, so what is stored and what is sent never share objects.</summary>
        public static T Copy<T>(T value) where T : class
        {
            if (value == null) return null;
            var serializer = new DataContractSerializer(typeof(T));
            using (var stream = new MemoryStream())
            {
                serializer.WriteObject(stream, value);
                stream.Position = 0;
                return (T)serializer.ReadObject(stream);
            }
        }
    }
}
