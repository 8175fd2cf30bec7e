/*
 * Runs the provisioning client against the loyalty service fixture: a device session is created,
 * then read back by the key it returned and compared field by field, and an unknown key is shown
 * to fail with a RestException carrying 404 Not Found.
 */
using System.Net;
using System.Threading.Tasks;
using lorlaVel.Connectors;
using Xunit;

namespace LorlaVel.Tests.Sdk
{
    [Collection(LoyaltyServiceFixture.Collection)]
    public class ProvisioningTests
    {
        private readonly ProvisioningService _service;

        public ProvisioningTests(LoyaltyServiceFixture fixture)
        {
            _service = new ProvisioningService(fixture.BaseUrl);
        }

        [Fact]
        public async Task DeviceSessionIsCreatedAndReadBack()
        {
            var command = new ProvisionDeviceSessionCommand { ConnectorKey = "rms-connector", EditionProductCode = "POS" };
            // The custom store code set before the call must come back on the read session as
            // StoreCode.
            command.CustomSettings.StoreCode = "S001";

            var created = await _service.CreateProvisionDeviceSessionAsync(command);
            var read = await _service.GetProvisionSessionAsync(created.ProvisionSessionKey);

            Assert.False(string.IsNullOrEmpty(created.ProvisionSessionKey));
            Assert.True(created.ProvisionDevice);
            Assert.Equal(created.ConnectorUid, read.ConnectorUid);
            Assert.Equal("rms-connector", read.ConnectorKey);
            Assert.Equal("POS", read.EditionProductCode);
            Assert.Equal("S001", (string)read.CustomSettings.StoreCode);
        }

        [Fact]
        public async Task UnknownSessionKeyIsNotFound()
        {
            var error = await Assert.ThrowsAsync<RestException>(() => _service.GetProvisionSessionAsync("no-such-key"));

            Assert.Equal(HttpStatusCode.NotFound, error.StatusCode);
        }
    }
}
