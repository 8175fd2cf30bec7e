/*
 * Checks LoyaltyClient's registration and its state flags against the shared loyalty service
 * fixture. The cases are a successful registration, an offline client registering when a hook
 * asks, a login domain the service rejects, and failover with and without a local engine. Each
 * test builds a fresh client from CoreSettings.Locked(_service) and changes only the setting it is
 * about.
 */
using System.Threading.Tasks;
using LorlaVel.POSConnector.Core;
using Xunit;

namespace LorlaVel.Tests.Core
{
    [Collection(LoyaltyServiceFixture.Collection)]
    public class LoyaltyClientTests
    {
        readonly LoyaltyServiceFixture _service;

        public LoyaltyClientTests(LoyaltyServiceFixture service)
        {
            _service = service;
        }

        [Fact]
        public async Task RegistrationBringsTheClientOnlineWithTheDeviceProfileAndTellsSubscribers()
        {
            var client = new LoyaltyClient(CoreSettings.Locked(_service));
            ILoyaltyClient registered = null;
            // Captures the client passed to subscribers, to prove the notification names this same
            // instance.
            client.SubscribeToRegisterNotifications((s, e) => registered = e.Client);

            await Task.Run(() => client.RegisterAsync());

            Assert.True(client.EnabledAndOnline);
            Assert.Same(client, registered);
            Assert.Equal("Loyalty Program", client.DeviceSettings.LoyaltyTenderName);
            Assert.Equal("STORE", client.DefaultChannel.Code);
            Assert.Equal(_service.BaseUrl + "le/", client.ServiceUrls.LoyaltyEngineApiUrl);
        }

        [Fact]
        public void AnEnabledOfflineClientRegistersBehindTheSplashBeforeAHookGoesOn()
        {
            using var ui = new UiContext();
            var client = new LoyaltyClient(CoreSettings.Locked(_service));

            // A false result means the calling hook may go on; the client has registered during
            // the call itself.
            var mustStop = client.CheckEnabledAndOnline(null);

            Assert.False(mustStop);
            Assert.True(client.EnabledAndOnline);

            client.DisableProcessing();
            // Once processing is disabled, the same check tells the hook to stop.
            Assert.True(client.CheckEnabledAndOnline(null));
        }

        [Fact]
        public async Task RegistrationWithAnUnknownDomainLeavesTheClientOffline()
        {
            var settings = CoreSettings.Locked(_service);
            // Only the domain changes, so the failure comes from the login alone.
            settings.LoginDomain = "nobody";
            var client = new LoyaltyClient(settings);
            string status = null;

            await Task.Run(() => client.RegisterAsync(status: s => status = s));

            // A failed registration leaves the client enabled but offline, and the status callback
            // receives the failure text.
            Assert.True(client.Enabled);
            Assert.False(client.Online);
            Assert.StartsWith("Registration failed", status);
        }

        [Fact]
        public async Task FailoverSwitchesToTheLocalEngineWhenOneIsSetElseBypassesTheSale()
        {
            var settings = CoreSettings.Locked(_service);
            // Points the local engine at the fixture's engine path, so failover has an engine to
            // switch to.
            settings.LocalEngineUrl = _service.BaseUrl + "le/";
            var withLocal = new LoyaltyClient(settings);
            await Task.Run(() => withLocal.RegisterAsync());

            // With a local engine, failover leaves the primary engine and stays online without
            // bypassing the sale.
            withLocal.FailOver();

            Assert.False(withLocal.PrimaryEngine);
            Assert.False(withLocal.BypassCurrentTransaction);
            Assert.True(withLocal.Online);

            // The settings object is reused; clearing the local engine makes the second client
            // cloud only.
            settings.LocalEngineUrl = null;
            var cloudOnly = new LoyaltyClient(settings);
            await Task.Run(() => cloudOnly.RegisterAsync());
            // The cart id is kept, to show that ClearCustomer starts a new cart.
            var cart = cloudOnly.CurrentCartUid;

            // Without a local engine, failover keeps the primary engine and bypasses the current
            // sale instead.
            cloudOnly.FailOver();
            Assert.True(cloudOnly.BypassCurrentTransaction);
            Assert.True(cloudOnly.PrimaryEngine);

            // Clearing the customer ends the bypass and opens a new cart.
            cloudOnly.ClearCustomer();
            Assert.False(cloudOnly.BypassCurrentTransaction);
            Assert.NotEqual(cart, cloudOnly.CurrentCartUid);
        }
    }
}
