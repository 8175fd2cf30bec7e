/*
 * Builds one REST client from the grid URL and a device's access key and hands it to two resource
 * objects, one for customer lookups and one for inventory. Each resource method builds a request
 * for a route, fills any route placeholders with the given ids, and returns the response body
 * deserialized as a list.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using lorlaVel.Connectors.Grid.Customers;

namespace lorlaVel.Connectors.Grid
{
    /// <summary>
    /// Client of the grid API for one device, identified by its access key.
    /// </summary>
    public class GridService
    {
        public GridService(string gridApiUrl, string accessKey)
        {
            // Both resources share this one client, so the access key set here applies to every
            // request either of them makes.
            var client = new RestClient(gridApiUrl) { AccessKey = accessKey };
            CustomerResource = new GridCustomerResource(client);
            InventoryResource = new InventoryResource(client);
        }

        public GridCustomerResource CustomerResource { get; private set; }
        public InventoryResource InventoryResource { get; private set; }
    }

    public class GridCustomerResource
    {
        private readonly RestClient _client;

        public GridCustomerResource(RestClient client)
        {
            _client = client;
        }

        public async Task<IEnumerable<FrequentBuyerProductBalance>> GetFrequentBuyerProductBalancesAsync(Guid customerUid, Guid ruleUid, CancellationToken? token = null)
        {
            // The route is filled with customerUid first and ruleUid second, so swapping the
            // arguments asks about the wrong customer or rule. The list comes back typed as
            // IEnumerable.
            return await _client.GetAsync<List<FrequentBuyerProductBalance>>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.CustomerProductBalances, customerUid, ruleUid)), token).ConfigureAwait(false);
        }

        public async Task<IEnumerable<ShippingAddress>> GetShippingAddressesAsync(Guid customerUid, CancellationToken? token = null)
        {
            return await _client.GetAsync<List<ShippingAddress>>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.CustomerShippingAddresses, customerUid)), token).ConfigureAwait(false);
        }
    }

    public class InventoryResource
    {
        private readonly RestClient _client;

        public InventoryResource(RestClient client)
        {
            _client = client;
        }

        public async Task<IEnumerable<InventoryLocation>> GetAllInventoryLocationsAsync(CancellationToken? token = null)
        {
            // The route has no placeholders. ConfigureAwait(false) lets the rest of the method run
            // off the caller's synchronization context.
            return await _client.GetAsync<List<InventoryLocation>>(new RestRequest(ServiceRoutes.InventoryLocations), token).ConfigureAwait(false);
        }
    }
}
