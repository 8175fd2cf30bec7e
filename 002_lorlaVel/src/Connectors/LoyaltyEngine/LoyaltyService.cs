/*
 * Builds one REST client from the engine URL and a device's access key and shares it among three
 * resources: carts, customers and system data. Each method builds a request for a route, fills
 * route placeholders with a uid or code, and returns the client's task for the deserialized body;
 * only the convenience SaveAsync awaits. Cart commands name the cart by CartUid and carry their
 * own Uid as well. Reads of the device profile, session, channels, countries and states fill the
 * reference types.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;

namespace lorlaVel.Connectors.LoyaltyEngine
{
    /// <summary>
    /// Client of the loyalty engine API for one device, identified by its access key.
    /// </summary>
    public class LoyaltyService
    {
        public LoyaltyService(string loyaltyEngineApiUrl, string accessKey)
        {
            // This is the only client, so the access key set here applies to every cart, customer
            // and system request.
            var client = new RestClient(loyaltyEngineApiUrl) { AccessKey = accessKey };
            CartResource = new CartResource(client);
            CustomerResource = new CustomerResource(client);
            SystemResource = new SystemResource(client);
        }

        public CartResource CartResource { get; private set; }
        public CustomerResource CustomerResource { get; private set; }
        public SystemResource SystemResource { get; private set; }
    }

    public class CartResource
    {
        private readonly RestClient _client;

        public CartResource(RestClient client)
        {
            _client = client;
        }

        public Task<CalculatedCart> CalculateAsync(CalculateCartCommand command, CancellationToken? token = null)
        {
            return _client.PostAsync<CalculateCartCommand, CalculatedCart>(new RestRequest<CalculateCartCommand>(ServiceRoutes.CartCalculate, command), token);
        }

        public Task<CalculatedCart> GetAsync(Guid cartUid, CancellationToken? token = null)
        {
            // Reads a cart by uid and returns the same CalculatedCart shape that calculation
            // returns, holding the cart and its loyalty summary.
            return _client.GetAsync<CalculatedCart>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.Cart, cartUid)), token);
        }

        public Task<Customer> GetCustomerAsync(Guid cartUid, CancellationToken? token = null)
        {
            return _client.GetAsync<Customer>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.CartCustomer, cartUid)), token);
        }

        public Task<CalculatedCart> ClearCustomerAsync(Guid cartUid, CancellationToken? token = null)
        {
            // Uses the same route as GetCustomerAsync, but with a DELETE instead of a GET, and it
            // answers with a CalculatedCart rather than a Customer.
            return _client.DeleteAsync<CalculatedCart>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.CartCustomer, cartUid)), token);
        }

        public Task<CartApproval> ApproveAsync(ApproveCartCommand command, CancellationToken? token = null)
        {
            return _client.PostAsync<ApproveCartCommand, CartApproval>(new RestRequest<ApproveCartCommand>(ServiceRoutes.CartApprove, command), token);
        }

        public Task<CartCommitment> CommitAsync(CommitCartCommand command, CancellationToken? token = null)
        {
            return _client.PostAsync<CommitCartCommand, CartCommitment>(new RestRequest<CommitCartCommand>(ServiceRoutes.CartCommit, command), token);
        }

        public Task<CalculatedCart> AddRuleExclusionsAsync(AddRuleExclusionsCommand command, CancellationToken? token = null)
        {
            // Answers with a CalculatedCart, as AddCouponsAsync and RemoveRuleExclusionAsync do,
            // so the caller gets the cart back from the same call.
            return _client.PostAsync<AddRuleExclusionsCommand, CalculatedCart>(new RestRequest<AddRuleExclusionsCommand>(ServiceRoutes.CartAddRuleExclusions, command), token);
        }

        public Task<CalculatedCart> AddCouponsAsync(AddCouponsCommand command, CancellationToken? token = null)
        {
            return _client.PostAsync<AddCouponsCommand, CalculatedCart>(new RestRequest<AddCouponsCommand>(ServiceRoutes.CartAddCoupons, command), token);
        }

        public Task<CalculatedCart> RemoveRuleExclusionAsync(RemoveRuleExclusionsCommand command, CancellationToken? token = null)
        {
            // The name is singular, but it posts a command holding a list of rules to the plural
            // removal route.
            return _client.PostAsync<RemoveRuleExclusionsCommand, CalculatedCart>(new RestRequest<RemoveRuleExclusionsCommand>(ServiceRoutes.CartRemoveRuleExclusions, command), token);
        }
    }

    public class CustomerResource
    {
        private readonly RestClient _client;

        public CustomerResource(RestClient client)
        {
            _client = client;
        }

        /// <summary>
        /// Looks up one customer by Uid, whereas SearchAsync looks up by code and may return
        /// several.
        /// </summary>
        public Task<Customer> GetAsync(Guid customerUid, CancellationToken? token = null)
        {
            return _client.GetAsync<Customer>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.Customer, customerUid)), token);
        }

        /// <summary>
        /// The customers whose code is the one given: none, one, or several.
        /// </summary>
        public Task<List<Customer>> SearchAsync(string code, CancellationToken? token = null)
        {
            // The code is formatted into the route itself rather than sent as a body.
            return _client.GetAsync<List<Customer>>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.CustomerSearch, code)), token);
        }

        public Task<CommandResult<Customer>> SaveAsync(SaveCustomerCommand command, CancellationToken? token = null)
        {
            return _client.PostAsync<SaveCustomerCommand, CommandResult<Customer>>(new RestRequest<SaveCustomerCommand>(ServiceRoutes.CustomerSave, command), token);
        }

        /// <summary>
        /// Saves the customer as a new command and returns it as stored.
        /// </summary>
        public async Task<Customer> SaveAsync(Customer customer, CancellationToken? token = null)
        {
            // A fresh Guid is made on each call, so two saves of the same customer go out as two
            // distinct commands. Only Entity is kept from the result, and its Uid is dropped.
            var result = await SaveAsync(new SaveCustomerCommand { Uid = Guid.NewGuid(), Customer = customer }, token).ConfigureAwait(false);
            return result.Entity;
        }
    }

    public class SystemResource
    {
        private readonly RestClient _client;

        public SystemResource(RestClient client)
        {
            _client = client;
        }

        public Task<Session> GetSessionAsync(CancellationToken? token = null)
        {
            return _client.GetAsync<Session>(new RestRequest(ServiceRoutes.SystemSession), token);
        }

        public Task<DeviceProfile> GetDeviceProfileAsync(CancellationToken? token = null)
        {
            // No route values are filled in: the route alone selects the profile.
            return _client.GetAsync<DeviceProfile>(new RestRequest(ServiceRoutes.SystemDeviceProfile), token);
        }

        public Task<List<Channel>> GetChannelsAsync(CancellationToken? token = null)
        {
            return _client.GetAsync<List<Channel>>(new RestRequest(ServiceRoutes.SystemChannels), token);
        }

        public Task<List<Country>> GetCountriesAsync(CancellationToken? token = null)
        {
            return _client.GetAsync<List<Country>>(new RestRequest(ServiceRoutes.SystemCountries), token);
        }

        public Task<List<State>> GetStatesAsync(Guid countryUid, CancellationToken? token = null)
        {
            // Fills the route with the country's Uid; each State returned has a CountryUid field
            // naming the country it belongs to.
            return _client.GetAsync<List<State>>(new RestRequest(ServiceRoutes.Format(ServiceRoutes.SystemStates, countryUid)), token);
        }
    }
}
