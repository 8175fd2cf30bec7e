using System.Threading;
using System.Threading.Tasks;

namespace lorlaVel.Connectors
{
    /// <summary>
    /// The domain service: where each lorlaVel service of a login domain answers.
    /// </summary>
    public static class lorlaVelService
    {
        public static Task<ServiceUrlResponse> GetServiceUrlsAsync(string loginDomain, string domainServiceUrl, CancellationToken? token = null)
        {
            var client = new RestClient(domainServiceUrl);
            return client.GetAsync<ServiceUrlResponse>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.ServiceUrls, loginDomain)), token);
        }
    }

    /// <summary>
    /// The service URLs as the domain service answers them.
    /// </summary>
    public class ServiceUrlResponse : ServiceUrls
    {
    }
}
