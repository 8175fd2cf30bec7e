/*
 * Creates and reads provisioning sessions through one RestClient built in the constructor. Each of
 * the four create methods wraps its command in a typed RestRequest and posts it to its own path
 * under api/v4/ServiceProvisioning/Sessions, which also sets the type of command it accepts. Each
 * of them returns the reply as a ProvisionSession, and GetProvisionSessionAsync fetches one back
 * by its key. Every call passes the optional cancellation token on to the client.
 */
using lorlaVel.Entities;
using System.Threading;
using System.Threading.Tasks;

namespace lorlaVel.Connectors
{
    public class ProvisioningService
    {
        /// <summary>
        /// Built once per service instance, and all requests share it along with its base URL.
        /// </summary>
        private RestClient _client;

        public ProvisioningService(string domainServiceUrl = null)
        {
            // Only a null argument selects the built-in base URL; an empty string is passed on as
            // given.
            _client = new RestClient(domainServiceUrl ?? "https://domain.example");
        }

        public async Task<ProvisionSession> CreateProvisionApplicationSessionAsync(ProvisionApplicationSessionCommand provisionCommand, CancellationToken? token = null)
        {
            var request = new RestRequest<ProvisionApplicationSessionCommand>("api/v4/ServiceProvisioning/Sessions/Applications", provisionCommand);
            // ConfigureAwait(false) resumes without the caller's synchronization context, so a
            // caller that blocks on the task from a UI thread does not deadlock.
            var session = await _client.PostAsync<ProvisionApplicationSessionCommand, ProvisionSession>(request, token).ConfigureAwait(continueOnCapturedContext: false);
            return session;
        }

        public async Task<ProvisionSession> CreateProvisionDeviceSessionAsync(ProvisionDeviceSessionCommand provisionDeviceCommand, CancellationToken? token = null)
        {
            var request = new RestRequest<ProvisionDeviceSessionCommand>("api/v4/ServiceProvisioning/Sessions/Devices", provisionDeviceCommand);
            var session = await _client.PostAsync<ProvisionDeviceSessionCommand, ProvisionSession>(request, token).ConfigureAwait(continueOnCapturedContext: false);
            return session;
        }

        public async Task<ProvisionSession> CreateProvisionServiceProviderSessionAsync(ProvisionServiceProviderSessionCommand provisionCommand, CancellationToken? token = null)
        {
            var request = new RestRequest<ProvisionServiceProviderSessionCommand>("api/v4/ServiceProvisioning/Sessions/ServiceProviders", provisionCommand);
            var session = await _client.PostAsync<ProvisionServiceProviderSessionCommand, ProvisionSession>(request, token).ConfigureAwait(continueOnCapturedContext: false);
            return session;
        }

        public async Task<ProvisionSession> CreateProvisionPluginSessionAsync(ProvisionPluginSessionCommand provisionCommand, CancellationToken? token = null)
        {
            var request = new RestRequest<ProvisionPluginSessionCommand>("api/v4/ServiceProvisioning/Sessions/Plugins", provisionCommand);
            var session = await _client.PostAsync<ProvisionPluginSessionCommand, ProvisionSession>(request, token).ConfigureAwait(continueOnCapturedContext: false);
            return session;
        }

        public async Task<ProvisionSession> GetProvisionSessionAsync(string provisionKey, CancellationToken? token = null)
        {
            // The key becomes the last path segment, so key abc gives
            // api/v4/ServiceProvisioning/Sessions/abc.
            var request = new RestRequest("api/v4/ServiceProvisioning/Sessions/" + provisionKey);
            var session = await _client.GetAsync<ProvisionSession>(request, token).ConfigureAwait(continueOnCapturedContext: false);
            return session;
        }

    }
}
