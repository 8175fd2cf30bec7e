// Stand-in for the hosted lorlaVel services (see README): the HTTP side. Every route the SDK
// clients call comes from lorlaVel.Connectors.ServiceRoutes, so clients and stand-in agree.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using lorlaVel.Connectors;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace LoyaltyService
{
    /// <summary>
    /// A failed request: HTTP status plus the ApiError body the SDK reads.
    /// </summary>
    public class ServiceException : Exception
    {
        public ServiceException(HttpStatusCode status, string code, string message) : base(message)
        {
            Status = status;
            Code = code;
        }

        public HttpStatusCode Status { get; }
        public string Code { get; }
    }

    public class LoyaltyServer : IDisposable
    {
        private delegate object Handler(RouteCall call);

        private class Route
        {
            public string Method;
            public string Prefix;
            public Regex Pattern;
            public bool NeedsAccessKey;
            public Handler Handler;
        }

        private readonly LoyaltyState _state;
        private readonly HttpListener _listener = new HttpListener();
        private readonly List<Route> _routes = new List<Route>();
        private readonly TextWriter _log;

        /// <summary>
        /// With a log, each call served is written to it as one line: method, path, and the cart's Uid
        /// on cart calls, so a person can act on the cart a snippet page would.
        /// </summary>
        public LoyaltyServer(LoyaltyState state, TextWriter log = null)
        {
            _state = state;
            _log = log;
            _listener.Prefixes.Add(state.BaseUrl);

            // Domain service (provisioning and service URLs), at the root.
            Add("POST", "", ServiceRoutes.ProvisionSessions + "{0}", false, c => _state.CreateProvisionSession(c.Id(0), c.Body<ProvisionSession>()));
            Add("GET", "", ServiceRoutes.ProvisionSessions + "{0}", false, c => _state.GetProvisionSession(c.Id(0)));
            Add("GET", "", ServiceRoutes.ServiceUrls, false, c => _state.GetServiceUrls(c.Id(0)));

            // Grid.
            Add("POST", LoyaltyState.GridPrefix, ServiceRoutes.AccessKeys, false, c => _state.IssueAccessKey(c.Body<AccessKeyRequest>()));
            Add("GET", LoyaltyState.GridPrefix, ServiceRoutes.CustomerShippingAddresses, true, c => _state.GetShippingAddresses(c.Guid(0)));
            Add("GET", LoyaltyState.GridPrefix, ServiceRoutes.CustomerProductBalances, true, c => _state.GetProductBalances(c.Guid(0), c.Guid(1)));
            Add("GET", LoyaltyState.GridPrefix, ServiceRoutes.InventoryLocations, true, c => _state.Seed.InventoryLocations);

            // Loyalty engine.
            var le = LoyaltyState.LoyaltyEnginePrefix;
            Add("GET", le, ServiceRoutes.SystemSession, true, c => _state.CreateSession(c.AccessKey));
            Add("GET", le, ServiceRoutes.SystemDeviceProfile, true, c => _state.ProfileFor(c.AccessKey));
            Add("GET", le, ServiceRoutes.SystemChannels, true, c => _state.Seed.Channels);
            Add("GET", le, ServiceRoutes.SystemCountries, true, c => _state.Seed.Countries);
            Add("GET", le, ServiceRoutes.SystemStates, true, c => _state.Seed.States.Where(s => s.CountryUid == c.Guid(0)).ToList());
            Add("POST", le, ServiceRoutes.CartCalculate, true, c => _state.Calculate(c.Body<lorlaVel.Connectors.LoyaltyEngine.CalculateCartCommand>()));
            Add("POST", le, ServiceRoutes.CartApprove, true, c => _state.Approve(c.Body<lorlaVel.Connectors.LoyaltyEngine.ApproveCartCommand>()));
            Add("POST", le, ServiceRoutes.CartCommit, true, c => _state.Commit(c.Body<lorlaVel.Connectors.LoyaltyEngine.CommitCartCommand>()));
            Add("POST", le, ServiceRoutes.CartAddRuleExclusions, true, c => { var b = c.Body<lorlaVel.Connectors.LoyaltyEngine.AddRuleExclusionsCommand>(); return _state.ChangeExclusions(b.CartUid, b.Rules, true); });
            Add("POST", le, ServiceRoutes.CartRemoveRuleExclusions, true, c => { var b = c.Body<lorlaVel.Connectors.LoyaltyEngine.RemoveRuleExclusionsCommand>(); return _state.ChangeExclusions(b.CartUid, b.Rules, false); });
            Add("POST", le, ServiceRoutes.CartAddCoupons, true, c => _state.AddCoupons(c.Body<lorlaVel.Connectors.LoyaltyEngine.AddCouponsCommand>()));
            Add("GET", le, ServiceRoutes.Cart, true, c => _state.GetCart(c.Guid(0)));
            Add("GET", le, ServiceRoutes.CartCustomer, true, c => _state.GetCart(c.Guid(0)).Cart.Customer);
            Add("DELETE", le, ServiceRoutes.CartCustomer, true, c => _state.ClearCustomer(c.Guid(0)));
            Add("POST", le, ServiceRoutes.CustomerSave, true, c => _state.SaveCustomer(c.Body<lorlaVel.Connectors.LoyaltyEngine.SaveCustomerCommand>()));
            Add("GET", le, ServiceRoutes.CustomerSearch, true, c => _state.Seed.Customers.Where(x => string.Equals(x.Code, c.Id(0), StringComparison.OrdinalIgnoreCase)).Cast<lorlaVel.Connectors.LoyaltyEngine.Customer>().ToList());
            Add("GET", le, ServiceRoutes.Customer, true, c => _state.GetCustomer(c.Guid(0)));

            // Payments.
            var pay = LoyaltyState.PaymentPrefix;
            Add("POST", pay, ServiceRoutes.GiftCardActivate, true, c => _state.GiftCardActivate(c.Body<lorlaVel.Connectors.Payments.CardRequest>()));
            Add("POST", pay, ServiceRoutes.GiftCardCredit, true, c => _state.GiftCardCredit(c.Body<lorlaVel.Connectors.Payments.CardRequest>()));
            Add("POST", pay, ServiceRoutes.GiftCardCharge, true, c => _state.GiftCardCharge(c.Body<lorlaVel.Connectors.Payments.CardRequest>()));
            Add("POST", pay, ServiceRoutes.LoyaltyCredit, true, c => _state.LoyaltyCredit(c.Body<lorlaVel.Connectors.Payments.CardRequest>()));
            Add("POST", pay, ServiceRoutes.LoyaltyRedeem, true, c => _state.LoyaltyRedeem(c.Body<lorlaVel.Connectors.Payments.CardRequest>()));

            // Logging.
            Add("POST", LoyaltyState.LoggingPrefix, ServiceRoutes.Logs, true, c => _state.AddLogs(c.Body<List<LogEvent>>()));

            // What the POS snippet pages do when a person uses them (the pages themselves don't
            // render on Mono): attach a customer, apply a coupon, add a shipment, look up a card.
            var sn = LoyaltyState.SnippetsPrefix;
            Add("POST", sn, "api/Carts/{0}/Customer", false, c => _state.AttachCustomer(c.Guid(0), c.Body<lorlaVel.Connectors.LoyaltyEngine.Customer>()));
            Add("POST", sn, "api/Carts/{0}/Coupons", false, c => _state.AddCoupon(c.Guid(0), c.Body<string>()));
            Add("POST", sn, "api/Carts/{0}/Shipments", false, c => _state.AddShipment(c.Guid(0), c.Body<lorlaVel.Connectors.LoyaltyEngine.CartShipment>()));
            Add("GET", sn, "api/GiftCards/{0}", false, c => _state.GiftCardBalance(c.Id(0)));
        }

        private void Add(string method, string prefix, string template, bool needsAccessKey, Handler handler)
        {
            var pattern = "^" + Regex.Replace(Regex.Escape(prefix + template), @"\\\{\d\}", "([^/]+)") + "$";
            _routes.Add(new Route { Method = method, Prefix = prefix, Pattern = new Regex(pattern, RegexOptions.IgnoreCase), NeedsAccessKey = needsAccessKey, Handler = handler });
        }

        public void Start()
        {
            _listener.Start();
            Task.Run(ListenAsync);
        }

        private async Task ListenAsync()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = await _listener.GetContextAsync().ConfigureAwait(false);
                }
                catch (Exception)
                {
                    return;
                }
                var _ = Task.Run(() => Serve(context));
            }
        }

        private void Serve(HttpListenerContext context)
        {
            var response = context.Response;
            try
            {
                var path = context.Request.Url.AbsolutePath.TrimStart('/');
                if (context.Request.HttpMethod == "GET" && path.StartsWith(LoyaltyState.SnippetsPrefix + "POS/", StringComparison.OrdinalIgnoreCase))
                {
                    Write(response, HttpStatusCode.OK, "text/html", "<html><body>POS snippet " + WebUtility.HtmlEncode(path) + "</body></html>");
                    Log(context, path, context.Request.QueryString["CartUID"], "");
                    return;
                }

                Match match = null;
                var route = _routes.FirstOrDefault(r => r.Method == context.Request.HttpMethod && (match = r.Pattern.Match(path)).Success);
                if (route == null)
                    throw new ServiceException(HttpStatusCode.NotFound, "RouteNotFound", context.Request.HttpMethod + " " + path + " is not a route of this service.");

                string body;
                using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                    body = reader.ReadToEnd();

                var call = new RouteCall(match, body, context.Request.Headers[ServiceRoutes.AccessKeyHeader]);
                object data;
                lock (_state)
                {
                    if (route.NeedsAccessKey)
                        _state.DeviceFor(call.AccessKey);
                    data = route.Handler(call);
                }

                var envelope = new RestResponse<object> { Context = path, Status = "success", Data = data };
                Write(response, HttpStatusCode.OK, "application/json", JsonConvert.SerializeObject(envelope));
                Log(context, path, CartOf(data)?.ToString(), "");
            }
            catch (ServiceException e)
            {
                Log(context, context.Request.Url.AbsolutePath.TrimStart('/'), null, " -> " + (int)e.Status + " " + e.Message);
                Write(response, e.Status, "application/json", JsonConvert.SerializeObject(new ApiError { Code = e.Code, Message = e.Message }));
            }
            catch (Exception e)
            {
                Write(response, HttpStatusCode.InternalServerError, "application/json", JsonConvert.SerializeObject(new ApiError { Code = "ServerError", Message = e.Message }));
            }
        }

        private void Log(HttpListenerContext context, string path, string cartUid, string outcome) =>
            _log?.WriteLine(context.Request.HttpMethod + " " + path + (string.IsNullOrEmpty(cartUid) ? "" : " cart " + cartUid) + outcome);

        private static Guid? CartOf(object data) =>
            (data as lorlaVel.Connectors.LoyaltyEngine.CalculatedCart)?.Cart?.Uid
            ?? (data as lorlaVel.Connectors.LoyaltyEngine.CartApproval)?.CartUid
            ?? (data as lorlaVel.Connectors.LoyaltyEngine.CartCommitment)?.Cart?.Uid;

        private static void Write(HttpListenerResponse response, HttpStatusCode status, string contentType, string text)
        {
            try
            {
                var bytes = Encoding.UTF8.GetBytes(text);
                response.StatusCode = (int)status;
                response.ContentType = contentType;
                response.ContentLength64 = bytes.Length;
                response.OutputStream.Write(bytes, 0, bytes.Length);
                response.Close();
            }
            catch (Exception)
            {
                // The client went away.
            }
        }

        public void Dispose()
        {
            if (_listener.IsListening)
                _listener.Stop();
            _listener.Close();
        }
    }

    /// <summary>
    /// One request as a handler sees it: ids from the path, the JSON body and the access key.
    /// </summary>
    public class RouteCall
    {
        private readonly Match _match;
        private readonly string _body;

        public RouteCall(Match match, string body, string accessKey)
        {
            _match = match;
            _body = body;
            AccessKey = accessKey;
        }

        public string AccessKey { get; }

        public string Id(int index) => Uri.UnescapeDataString(_match.Groups[index + 1].Value);

        public Guid Guid(int index)
        {
            if (!System.Guid.TryParse(Id(index), out var value))
                throw new ServiceException(HttpStatusCode.BadRequest, "BadId", "'" + Id(index) + "' is not an id.");
            return value;
        }

        public T Body<T>()
        {
            try
            {
                var value = JsonConvert.DeserializeObject<T>(_body);
                if (value == null)
                    throw new ServiceException(HttpStatusCode.BadRequest, "MissingBody", "The request has no body.");
                return value;
            }
            catch (JsonException e)
            {
                throw new ServiceException(HttpStatusCode.BadRequest, "BadBody", e.Message);
            }
        }
    }
}
