using System.Threading;
using System.Threading.Tasks;

namespace lorlaVel.Connectors
{
    /// <summary>
    /// Locks a device to the connector: the grid checks the device key for the login domain and
    /// hands out the access key the device then uses with every service.
    /// </summary>
    public class KeyDispenser
    {
        private readonly string _loginDomain;
        private readonly RestClient _client;

        public KeyDispenser(string loginDomain, string gridApiUrl)
        {
            _loginDomain = loginDomain;
            _client = new RestClient(gridApiUrl);
        }

        public Task<string> GetAccessKeyAsync(string connectorKey, string deviceKey, CancellationToken? token = null)
        {
            var request = new AccessKeyRequest { LoginDomain = _loginDomain, ConnectorKey = connectorKey, DeviceKey = deviceKey };
            return _client.PostAsync<AccessKeyRequest, string>(new RestRequest<AccessKeyRequest>(ServiceRoutes.AccessKeys, request), token);
        }
    }

    public class AccessKeyRequest
    {
        public string LoginDomain { get; set; }
        public string ConnectorKey { get; set; }
        public string DeviceKey { get; set; }
    }
}
