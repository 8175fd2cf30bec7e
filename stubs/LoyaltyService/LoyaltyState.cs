// Stand-in for the hosted lorlaVel services (see README): their state, held in memory. It starts
// from a seed file (devices, reference data, rules, customers, cards) and changes only through
// what the clients send.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using lorlaVel.Connectors;
using lorlaVel.Connectors.Grid;
using lorlaVel.Connectors.Grid.Customers;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Connectors.Payments;
using lorlaVel.Entities;
using LorlaVel.VSFramework.Payments;
using Newtonsoft.Json;

namespace LoyaltyService
{
    public class SeedDevice
    {
        public string DeviceKey { get; set; }
        /// <summary>
        /// A key the device already holds, so it can call without locking first.
        /// </summary>
        public string AccessKey { get; set; }
        public DeviceProfile Profile { get; set; } = new DeviceProfile();
    }

    public class PriceRule
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public string ProductCode { get; set; }
        public string PriceLevelCode { get; set; }
        public decimal Price { get; set; }
    }

    /// <summary>
    /// A discount: a percentage and/or an amount off the matching lines (per unit) or, without a
    /// product code, off the whole cart. It may need a coupon, a customer, a minimum subtotal, and
    /// may cost loyalty points.
    /// </summary>
    public class DiscountRule
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public string ProductCode { get; set; }
        public decimal Percent { get; set; }
        public decimal Amount { get; set; }
        public decimal MinimumSubtotal { get; set; }
        public string CouponCode { get; set; }
        public bool RequiresCustomer { get; set; }
        public int PointsCost { get; set; }
    }

    public class TaxRate
    {
        public string Code { get; set; }
        public decimal Percent { get; set; }
    }

    public class LoyaltyRules
    {
        public decimal PointsPerUnit { get; set; }
        public decimal CurrencyPercent { get; set; }
        /// <summary>
        /// One coupon is awarded per full multiple of MinimumSubtotal a customer spends.
        /// </summary>
        public List<CouponAward> CouponAwards { get; set; } = new List<CouponAward>();
        public List<string> ReceiptMessage { get; set; } = new List<string>();
    }

    public class CouponAward
    {
        public string DisplayName { get; set; }
        public decimal MinimumSubtotal { get; set; }
    }

    public class SeedCustomer : Customer
    {
        public List<ShippingAddress> ShippingAddresses { get; set; } = new List<ShippingAddress>();
        public List<SeedProductBalance> ProductBalances { get; set; } = new List<SeedProductBalance>();
    }

    public class SeedProductBalance : FrequentBuyerProductBalance
    {
        public Guid RuleUid { get; set; }
    }

    public class GiftCard
    {
        public string Number { get; set; }
        public bool Active { get; set; }
        public decimal Balance { get; set; }
        public Guid CustomerUid { get; set; }
    }

    public class Seed
    {
        public List<string> LoginDomains { get; set; } = new List<string>();
        public List<SeedDevice> Devices { get; set; } = new List<SeedDevice>();
        public List<Channel> Channels { get; set; } = new List<Channel>();
        public List<Country> Countries { get; set; } = new List<Country>();
        public List<State> States { get; set; } = new List<State>();
        public List<InventoryLocation> InventoryLocations { get; set; } = new List<InventoryLocation>();
        public List<PriceRule> PriceRules { get; set; } = new List<PriceRule>();
        public List<DiscountRule> DiscountRules { get; set; } = new List<DiscountRule>();
        /// <summary>
        /// Taxes on every line's net amount.
        /// </summary>
        public List<TaxRate> TaxRates { get; set; } = new List<TaxRate>();
        public LoyaltyRules Loyalty { get; set; } = new LoyaltyRules();
        public List<SeedCustomer> Customers { get; set; } = new List<SeedCustomer>();
        public List<GiftCard> GiftCards { get; set; } = new List<GiftCard>();
    }

    public partial class LoyaltyState
    {
        public const string LoyaltyEnginePrefix = "le/";
        public const string GridPrefix = "grid/";
        public const string PaymentPrefix = "payments/";
        public const string LoggingPrefix = "logging/";
        public const string SnippetsPrefix = "snippets/";

        private readonly Dictionary<string, ProvisionSession> _provisionSessions = new Dictionary<string, ProvisionSession>();
        private readonly Dictionary<string, SeedDevice> _accessKeys = new Dictionary<string, SeedDevice>();
        private readonly Dictionary<string, Session> _sessions = new Dictionary<string, Session>();
        private readonly Dictionary<Guid, CardResponse> _redemptions = new Dictionary<Guid, CardResponse>();

        public string BaseUrl { get; private set; }
        public Seed Seed { get; private set; }
        public List<LogEvent> Logs { get; } = new List<LogEvent>();

        public static LoyaltyState Load(string seedFile, string baseUrl)
        {
            var seed = seedFile == null ? new Seed() : JsonConvert.DeserializeObject<Seed>(File.ReadAllText(seedFile));
            var state = new LoyaltyState { BaseUrl = baseUrl, Seed = seed };
            foreach (var device in seed.Devices.Where(d => !string.IsNullOrEmpty(d.AccessKey)))
                state._accessKeys[device.AccessKey] = device;
            return state;
        }

        private static ServiceException NotFound(string what) => new ServiceException(HttpStatusCode.NotFound, "NotFound", what + " was not found.");

        // Domain service

        public ServiceUrls GetServiceUrls(string loginDomain)
        {
            if (!Seed.LoginDomains.Contains(loginDomain, StringComparer.OrdinalIgnoreCase))
                throw NotFound("Login domain '" + loginDomain + "'");
            var port = new Uri(BaseUrl).Port;
            return new ServiceUrlResponse
            {
                LoginDomain = loginDomain,
                LoyaltyEngineApiUrl = BaseUrl + LoyaltyEnginePrefix,
                GridApiUrl = BaseUrl + GridPrefix,
                PaymentApiUrl = BaseUrl + PaymentPrefix,
                LoggingApiUrl = BaseUrl + LoggingPrefix,
                POSSnippetsUrl = BaseUrl + SnippetsPrefix,
                OrderEngineApiUrl = "http://127.0.0.1:" + (port + 1) + "/WS14/OrderProcessing.svc",
            };
        }

        public ProvisionSession CreateProvisionSession(string kind, ProvisionSession request)
        {
            if (!new[] { "Applications", "Devices", "ServiceProviders", "Plugins" }.Contains(kind))
                throw NotFound("Session kind '" + kind + "'");
            if (string.IsNullOrWhiteSpace(request.ConnectorKey))
                throw new ServiceException(HttpStatusCode.BadRequest, "ConnectorKeyRequired", "A connector key is required.");
            request.Uid = request.Uid == Guid.Empty ? Guid.NewGuid() : request.Uid;
            request.ProvisionSessionKey = Guid.NewGuid().ToString("N");
            request.ProvisionSnippetUrl = BaseUrl + SnippetsPrefix + "Provision/" + kind + "?key=" + request.ProvisionSessionKey;
            request.ConnectorUid = Guid.NewGuid();
            request.ProvisionDevice = kind == "Devices";
            request.Status = lorlaVel.CommandStatus.Pending;
            _provisionSessions[request.ProvisionSessionKey] = request;
            return request;
        }

        public ProvisionSession GetProvisionSession(string key)
        {
            if (!_provisionSessions.TryGetValue(key, out var session))
                throw NotFound("Provision session '" + key + "'");
            if (!string.IsNullOrEmpty(session.LoginDomain))
                session.ServiceUrls = GetServiceUrls(session.LoginDomain);
            return session;
        }

        // Grid

        public string IssueAccessKey(AccessKeyRequest request)
        {
            var device = Seed.Devices.FirstOrDefault(d => d.DeviceKey == request.DeviceKey);
            if (!Seed.LoginDomains.Contains(request.LoginDomain ?? "", StringComparer.OrdinalIgnoreCase) || device == null || string.IsNullOrWhiteSpace(request.ConnectorKey))
                throw new ServiceException(HttpStatusCode.Forbidden, "DeviceKeyRejected", "The device key is not valid for this login domain.");
            var key = Guid.NewGuid().ToString("N");
            _accessKeys[key] = device;
            return key;
        }

        public SeedDevice DeviceFor(string accessKey)
        {
            if (accessKey == null || !_accessKeys.TryGetValue(accessKey, out var device))
                throw new ServiceException(HttpStatusCode.Unauthorized, "AccessDenied", "The access key is missing or unknown.");
            return device;
        }

        public List<ShippingAddress> GetShippingAddresses(Guid customerUid) => FindCustomer(customerUid).ShippingAddresses;

        public List<FrequentBuyerProductBalance> GetProductBalances(Guid customerUid, Guid ruleUid) =>
            FindCustomer(customerUid).ProductBalances.Where(b => b.RuleUid == ruleUid).Cast<FrequentBuyerProductBalance>().ToList();

        // Loyalty engine: system

        /// <summary>
        /// A profile that names no legacy URL gets this stand-in's order-processing base.
        /// </summary>
        public DeviceProfile ProfileFor(string accessKey)
        {
            var profile = DeviceFor(accessKey).Profile;
            if (string.IsNullOrEmpty(profile.LegacyUrl))
                profile.LegacyUrl = "http://127.0.0.1:" + (new Uri(BaseUrl).Port + 1);
            return profile;
        }

        public Session CreateSession(string accessKey)
        {
            var session = new Session { Key = Guid.NewGuid().ToString("N") };
            _sessions[session.Key] = session;
            return session;
        }

        // Customers

        private SeedCustomer FindCustomer(Guid uid) => Seed.Customers.FirstOrDefault(c => c.Uid == uid) ?? throw NotFound("Customer " + uid);

        public Customer GetCustomer(Guid uid) => FindCustomer(uid);

        /// <summary>
        /// Raised when a client saves a customer through the loyalty engine, so a service that
        /// keeps the same customers (order processing) can take the edit.
        /// </summary>
        public event Action<Customer> CustomerSaved;

        /// <summary>
        /// Raised when a customer's loyalty points or currency change here (a committed cart, a loyalty
        /// credit or redemption), so a service that keeps the same customers can take the balances.
        /// </summary>
        public event Action<Customer> BalancesChanged;

        private void OnBalancesChanged(Customer customer) => BalancesChanged?.Invoke(customer);

        public CommandResult<Customer> SaveCustomer(SaveCustomerCommand command)
        {
            var stored = UpsertCustomer(command.Customer ?? throw new ServiceException(HttpStatusCode.BadRequest, "CustomerRequired", "A customer is required."));
            CustomerSaved?.Invoke(stored);
            return new CommandResult<Customer> { Uid = command.Uid, Entity = stored };
        }

        /// <summary>
        /// Stores what a customer's record holds, matched by Uid; balances and memberships stay the
        /// service's. A new customer keeps the Uid and Id it comes with, or gets new ones. Callers
        /// outside a request lock this state first.
        /// </summary>
        public Customer UpsertCustomer(Customer sent)
        {
            var stored = sent.Uid == Guid.Empty ? null : Seed.Customers.FirstOrDefault(c => c.Uid == sent.Uid);
            if (stored == null)
            {
                stored = new SeedCustomer
                {
                    Uid = sent.Uid == Guid.Empty ? Guid.NewGuid() : sent.Uid,
                    Id = sent.Id != 0 ? sent.Id : Seed.Customers.Select(c => c.Id).DefaultIfEmpty(0).Max() + 1,
                };
                Seed.Customers.Add(stored);
            }
            stored.Code = sent.Code ?? stored.Code;
            stored.FirstName = sent.FirstName;
            stored.LastName = sent.LastName;
            stored.CompanyName = sent.CompanyName;
            stored.EmailAddress = sent.EmailAddress;
            stored.Phone1 = sent.Phone1;
            stored.LoyaltyCardNumber = sent.LoyaltyCardNumber ?? stored.LoyaltyCardNumber;
            stored.Address = sent.Address;
            stored.Address1 = sent.Address1;
            stored.Address2 = sent.Address2;
            stored.City = sent.City;
            stored.State = sent.State;
            stored.PostalCode = sent.PostalCode;
            stored.Country = sent.Country;
            stored.BirthDate = sent.BirthDate;
            return stored;
        }

        // Payments

        private CardResponse Card(CardRequestStatus status, string message, decimal balance) => new CardResponse { Status = status, Message = message, CurrentBalance = balance };

        public CardResponse GiftCardActivate(CardRequest request)
        {
            var card = Seed.GiftCards.FirstOrDefault(c => c.Number == request.CardNumber);
            if (card != null && card.Active)
                return Card(CardRequestStatus.AlreadyActive, "Card " + request.CardNumber + " is already active.", card.Balance);
            if (card == null)
                Seed.GiftCards.Add(card = new GiftCard { Number = request.CardNumber });
            card.Active = true;
            card.Balance = request.Amount;
            card.CustomerUid = request.CustomerUid;
            return Card(CardRequestStatus.Success, "Card activated.", card.Balance);
        }

        private GiftCard ActiveCard(string number) => Seed.GiftCards.FirstOrDefault(c => c.Number == number && c.Active);

        public CardResponse GiftCardCredit(CardRequest request)
        {
            var card = ActiveCard(request.CardNumber);
            if (card == null)
                return Card(CardRequestStatus.NotFound, "Card " + request.CardNumber + " is not active.", 0);
            card.Balance += request.Amount;
            return Card(CardRequestStatus.Success, "Card credited.", card.Balance);
        }

        public CardResponse GiftCardCharge(CardRequest request)
        {
            var card = ActiveCard(request.CardNumber);
            if (card == null)
                return Card(CardRequestStatus.NotFound, "Card " + request.CardNumber + " is not active.", 0);
            if (card.Balance < request.Amount)
                return Card(CardRequestStatus.InsufficientFunds, "The card holds less than the amount.", card.Balance);
            card.Balance -= request.Amount;
            return Card(CardRequestStatus.Success, "Card charged.", card.Balance);
        }

        public CardResponse GiftCardBalance(string number)
        {
            var card = ActiveCard(number);
            return card == null ? Card(CardRequestStatus.NotFound, "Card " + number + " is not active.", 0) : Card(CardRequestStatus.Success, "", card.Balance);
        }

        public CardResponse LoyaltyCredit(CardRequest request)
        {
            var customer = Seed.Customers.FirstOrDefault(c => c.Uid == request.CustomerUid);
            if (customer == null)
                return Card(CardRequestStatus.NotFound, "No such customer.", 0);
            customer.CurrentLoyaltyCurrency += request.Amount;
            OnBalancesChanged(customer);
            return Card(CardRequestStatus.Success, "Loyalty currency credited.", customer.CurrentLoyaltyCurrency);
        }

        /// <summary>
        /// A repeated command (same CommandUid) gets the first answer again and takes nothing more.
        /// </summary>
        public CardResponse LoyaltyRedeem(CardRequest request)
        {
            if (_redemptions.TryGetValue(request.CommandUid, out var earlier))
                return earlier;
            var customer = Seed.Customers.FirstOrDefault(c => c.Uid == request.CustomerUid);
            CardResponse response;
            if (customer == null)
                response = Card(CardRequestStatus.NotFound, "No such customer.", 0);
            else if (customer.CurrentLoyaltyCurrency < request.Amount)
                response = Card(CardRequestStatus.InsufficientFunds, "The customer holds less loyalty currency than the amount.", customer.CurrentLoyaltyCurrency);
            else
            {
                customer.CurrentLoyaltyCurrency -= request.Amount;
                OnBalancesChanged(customer);
                response = Card(CardRequestStatus.Success, "Loyalty currency redeemed.", customer.CurrentLoyaltyCurrency);
            }
            if (request.CommandUid != Guid.Empty)
                _redemptions[request.CommandUid] = response;
            return response;
        }

        // Logging

        public int AddLogs(List<LogEvent> events)
        {
            Logs.AddRange(events);
            return events.Count;
        }
    }
}
