using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.OrderProcessing;
using POSConnector.Core.Services;
using Xunit;
using Engine = lorlaVel.Connectors.LoyaltyEngine;

namespace LorlaVel.Tests.OrderProcessing
{
    /// <summary>
    /// The connector's order-processing service (the ILoyaltyClient.LegacyService) against the loyalty
    /// stand-in's WCF service, reached through the custom URL of the connector settings.
    /// </summary>
    [Collection(LoyaltyServiceFixture.Collection)]
    public class OrderProcessingServiceTests
    {
        /// <summary>
        /// A new service for each test instance; it follows ConnectorSettings.Current, as the
        /// device key test shows when a changed key makes its calls fail.
        /// </summary>
        private readonly OrderProcessingService _orders = new OrderProcessingService();
        private readonly LoyaltyServiceFixture _service;

        public OrderProcessingServiceTests(LoyaltyServiceFixture service)
        {
            _service = service;
            // Runs before every test, so each test gets a new empty folder and a new Initialize
            // after whatever the previous test changed in ConnectorSettings.Current.
            var dir = Path.Combine(Path.GetTempPath(), "lorlavel-op-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Environment.SetEnvironmentVariable("LORLAVEL_SETTINGS_DIR", dir);
            ConnectorSettings.Initialize("Order processing tests");
            ConnectorSettings.Current.DeviceKey = LoyaltyServiceFixture.DeviceKey;
            ConnectorSettings.Current.UseDefaultUrl = false;
            // Only the scheme, host and the fixture's second port are given, not the
            // OrderProcessingUrl path.
            ConnectorSettings.Current.CustomUrl = "http://127.0.0.1:" + (service.Port + 1);
        }

        /// <summary>
        /// Fails the test at once when the save reports problems, so callers get back the customer
        /// the service stored, with its Id and Uid.
        /// </summary>
        private Customer NewCustomer(string lastName, decimal loyaltyDollars = 0)
        {
            var saved = _orders.SaveCustomer(new Customer { FirstName = "Test", LastName = lastName, LoyaltyDollars = loyaltyDollars }, false, false, 0);
            Assert.Empty(saved.Problems);
            return saved.Value;
        }

        [Fact]
        public async Task SavedCustomerLoadsBackWithTheNoteAddedToIt()
        {
            var customer = NewCustomer("Hopper");

            await _orders.AddCustomerNoteAsync(customer.Id, new CustomerNote { Title = "Call back", Message = "About the club" }, CancellationToken.None);
            // Customer.Entities.CustomerNote asks for the notes along with the customer, so Notes
            // holds the one just added.
            var loaded = await _orders.LoadCustomerByUidAsync(customer.Uid, Customer.Entities.CustomerNote, CancellationToken.None);

            Assert.Equal("Hopper", loaded.LastName);
            Assert.Equal(customer.AccountNumber, loaded.AccountNumber);
            Assert.Equal("About the club", loaded.Notes.Single().Message);
        }

        [Fact]
        public async Task GroupMembershipsListTheSavedOneUntilItIsDeleted()
        {
            var customer = NewCustomer("Liskov");
            var joined = _orders.SaveGroupMembership(new SubscriberGroupMembership { CustomerId = customer.Id, SubscriberGroupId = 1 }, false, false);

            var memberships = await _orders.GetGroupMembershipByCustomerIdAsync(customer.Id, SubscriberGroupMembership.Entities.SubscriberGroup, CancellationToken.None);
            Assert.Equal("Newsletter", memberships.Single().SubscriberGroup.Name);

            _orders.DeleteGroupMembership(joined.Value.Id);
            // After the delete, the customer's membership list is empty.
            Assert.Empty(await _orders.GetGroupMembershipByCustomerIdAsync(customer.Id, SubscriberGroupMembership.Entities.None, CancellationToken.None));
        }

        [Fact]
        public void LoyaltyTenderCaptureTakesTheBalanceAndReportsWhatItCannotTake()
        {
            var customer = NewCustomer("Hamilton", loyaltyDollars: 10m);

            var taken = _orders.LoyaltyTenderCapture(customer.Id, 4m);
            // Worked case: with 10 in loyalty dollars, taking 4 leaves 6, so a request for 7 is
            // refused and its one problem message quotes the 6.00 that remains.
            var refused = _orders.LoyaltyTenderCapture(customer.Id, 7m);

            Assert.True(taken.Value);
            Assert.Empty(taken.Problems);
            Assert.False(refused.Value);
            Assert.Contains("6.00", refused.Problems.Single().Message);
        }

        [Fact]
        public async Task TransactionCalculationCarriesDiscountsAndProblemsTogether()
        {
            // One line of 3 units at 10, a total of 30.
            var transaction = new Transaction { TransactionLines = new List<TransactionLine> { new TransactionLine { LookupCode = "A1", Price = 10m, Quantity = 3m } } };

            // Two coupon codes and one further id are sent. The expected result is a discount of
            // 3, all of it on the single line, plus one problem naming OLD5. So an accepted code
            // and a rejected code come back in the same calculation.
            var calculation = await _orders.CalculateTransactionAsync(transaction, new List<string> { "SAVE10", "OLD5" }, new List<int> { 82 }, CancellationToken.None);

            Assert.Equal(3m, calculation.Info.Discount);
            Assert.Equal(3m, calculation.Transaction.TransactionLines.Single().TransactionDiscount);
            Assert.Contains("OLD5", calculation.Problems.Single().Message);
        }

        private LoyaltyClient RegisteredClient()
        {
            var settings = ConnectorSettings.Current;
            settings.LoginDomain = LoyaltyServiceFixture.LoginDomain;
            // The access key goes into the settings encrypted, the form in which the settings hold
            // it.
            settings.AccessKey = new lorlaVel.Utilities.EncryptDecrypt().EncryptData(LoyaltyServiceFixture.AccessKey);
            settings.OverrideDomainUrl = _service.BaseUrl;
            return new LoyaltyClient(settings);
        }

        [Fact]
        public async Task ACustomerLoadedAfterASaleHasThePointsAndCurrencyTheSaleBooked()
        {
            var customer = NewCustomer("Noether");
            var client = RegisteredClient();
            await client.RegisterAsync();
            // The sale as the tender and receipt hooks book it on the loyalty engine.
            var cartUid = Guid.NewGuid();
            await client.LoyaltyService.CartResource.CalculateAsync(new Engine.CalculateCartCommand
            {
                Uid = Guid.NewGuid(),
                Cart = new Engine.Cart { Uid = cartUid, ChannelCode = "STORE", Customer = new Engine.Customer { Uid = customer.Uid },
                    Lines = new List<Engine.Entities.CartLine> { new Engine.Entities.CartLine { ExternalKey = "1", ProductCode = "BEANS", Quantity = 2, Price = 24m } } }
            });
            await client.LoyaltyService.CartResource.CommitAsync(new Engine.CommitCartCommand { Uid = Guid.NewGuid(), CartUid = cartUid });

            var booked = await client.LoyaltyService.CustomerResource.GetAsync(customer.Uid);
            // Loaded with no extra entities; the customer's points and currency must match what
            // the engine itself reports for that customer.
            var loaded = await _orders.LoadCustomerByUidAsync(customer.Uid, Customer.Entities.None, CancellationToken.None);

            Assert.NotEqual(0, booked.CurrentLoyaltyPoints);
            Assert.Equal(booked.CurrentLoyaltyPoints, loaded.LoyaltyPoints);
            Assert.Equal(booked.CurrentLoyaltyCurrency, loaded.LoyaltyDollars);
        }

        [Fact]
        public async Task ARegisteredClientReachesTheServiceAtTheAddressItsDeviceProfileGives()
        {
            // With the default URL back on, the custom URL set in the constructor is not used, so
            // the client must find the service through its registered device profile.
            ConnectorSettings.Current.UseDefaultUrl = true;
            var client = RegisteredClient();

            await client.RegisterAsync();
            var device = await client.LegacyService.GetCurrentDeviceAsync(CancellationToken.None);

            Assert.Equal("POS1", device.Title);
            Assert.Equal("Main Street", device.Store.Name);
        }

        [Fact]
        public async Task AnUnknownDeviceKeyFailsTheCallAndACancelledWaitEndsIt()
        {
            ConnectorSettings.Current.DeviceKey = "UNKNOWN";
            // The synchronous and asynchronous calls fail with the same message.
            Assert.Equal("The client key is not valid.", Assert.ThrowsAny<Exception>(() => _orders.GetAllClubs(Club.Entities.None)).Message);
            Assert.Equal("The client key is not valid.", (await Assert.ThrowsAnyAsync<Exception>(() => _orders.GetCurrentDeviceAsync(CancellationToken.None))).Message);

            // The valid key is restored first, so the only cause left for failure is the token,
            // which is created already cancelled.
            ConnectorSettings.Current.DeviceKey = LoyaltyServiceFixture.DeviceKey;
            await Assert.ThrowsAnyAsync<OperationCanceledException>(() => _orders.GetAllClubsAsync(Club.Entities.None, new CancellationToken(true)));
        }
    }
}
