// Stand-in for the maker's older SOAP proxies of the order-processing and reference-entity services
// (LorlaVel.VSFramework.OrderProcessing.OrderProcessingWse, LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtWse)
// that 007's screens use: arrays, top-level XEntities enums and the event-based Async pattern. They call the same
// order-processing service as OrderProcessingClient: the service of "{base}/1.3/X.asmx" is "{base}/WS14/OrderProcessing.svc",
// and the device key is the user name of the username token set as client credential.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.ServiceModel;
using LorlaVel.VSFramework.Base.Services;
using Microsoft.Web.Services3;
using Microsoft.Web.Services3.Security.Tokens;

namespace LorlaVel.VSFramework.OrderProcessing
{
    [Flags] public enum ClubEntities { None = 0, CodeDefinitions = 1 }
    [Flags] public enum CustomerEntities { None = 0, CustomerAddress = 1, CustomerNote = 2, LoyaltyProgramMembership = 4, SubscriberGroupMembership = 8 }
    [Flags] public enum LocationEntities { None = 0 }
    [Flags] public enum OrderEntities { None = 0, OrderPackage = 1 }
    [Flags] public enum ShippingAddressEntities { None = 0 }
    [Flags] public enum SubscriberGroupEntities { None = 0 }
    [Flags] public enum TransactionEntities { None = 0, TransactionLine = 1 }

    /// <summary>Base of the SOAP proxies: reaches the order-processing service for the proxy's Url and credential.</summary>
    public abstract class LegacyServiceProxy : WebServicesClientProtocol
    {
        protected string DeviceKey => (ClientCredential as UsernameToken)?.Username;

        protected T Call<T>(Func<OrderProcessingClient, T> call)
        {
            var svc = WebServices.GetOrderProcessingClient(new EndpointAddress(ServiceUrl()));
            try
            {
                var result = call(svc);
                svc.Close();
                return result;
            }
            catch (Exception)
            {
                svc.Abort();
                throw;
            }
        }

        private string ServiceUrl()
        {
            var url = Url ?? string.Empty;
            var legacy = url.LastIndexOf("/1.3/", StringComparison.OrdinalIgnoreCase);
            return (legacy >= 0 ? url.Substring(0, legacy) : url.TrimEnd('/')) + "/WS14/OrderProcessing.svc";
        }

        /// <summary>Runs a call on the thread pool and reports its end on the caller's context, as ASMX proxies do.</summary>
        protected void CallAsync<T>(Func<T> call, object userState, Action<T, Exception, bool, object> raise)
        {
            var operation = AsyncOperationManager.CreateOperation(userState);
            System.Threading.Tasks.Task.Run(() =>
            {
                T result = default(T);
                Exception error = null;
                try
                {
                    result = call();
                }
                catch (Exception ex)
                {
                    error = ex;
                }
                operation.PostOperationCompleted(_ => raise(result, error, false, userState), null);
            });
        }
    }

    public class OrderProcessingWse : LegacyServiceProxy
    {
        public event LoadCustomerCompletedEventHandler LoadCustomerCompleted;
        public event LoadCustomerFromAccountNumberCompletedEventHandler LoadCustomerFromAccountNumberCompleted;
        public event GetAllSubscriberGroupsCompletedEventHandler GetAllSubscriberGroupsCompleted;
        public event GetAllTransactionsByCustomerCompletedEventHandler GetAllTransactionsByCustomerCompleted;
        public event GetPickupOrdersByCustomerCompletedEventHandler GetPickupOrdersByCustomerCompleted;
        public event SaveClubMembershipCompletedEventHandler SaveClubMembershipCompleted;

        private static Customer.Entities Map(CustomerEntities entities) => (Customer.Entities)(int)entities;

        public void GetCurrentDeviceInfo(out int tenantId, out int deviceProfileId, out int deviceId)
        {
            int tenant = 0, profile = 0, device = 0;
            Call(svc => { svc.GetCurrentDeviceInfo(DeviceKey, out tenant, out profile, out device); return true; });
            tenantId = tenant;
            deviceProfileId = profile;
            deviceId = device;
        }

        public Customer LoadCustomer(int id, CustomerEntities entities)
        {
            return Call(svc => svc.LoadCustomer(DeviceKey, id, Map(entities)));
        }

        public void LoadCustomerAsync(int id, CustomerEntities entities) => LoadCustomerAsync(id, entities, null);

        public void LoadCustomerAsync(int id, CustomerEntities entities, object userState)
        {
            CallAsync(() => LoadCustomer(id, entities), userState,
                (r, e, c, s) => LoadCustomerCompleted?.Invoke(this, new LoadCustomerCompletedEventArgs(r, e, c, s)));
        }

        public Customer LoadCustomerFromAccountNumber(string accountNumber, CustomerEntities entities)
        {
            return Call(svc => svc.LoadCustomerFromAccountNumber(DeviceKey, accountNumber, Map(entities)));
        }

        public void LoadCustomerFromAccountNumberAsync(string accountNumber, CustomerEntities entities) => LoadCustomerFromAccountNumberAsync(accountNumber, entities, null);

        public void LoadCustomerFromAccountNumberAsync(string accountNumber, CustomerEntities entities, object userState)
        {
            CallAsync(() => LoadCustomerFromAccountNumber(accountNumber, entities), userState,
                (r, e, c, s) => LoadCustomerFromAccountNumberCompleted?.Invoke(this, new LoadCustomerFromAccountNumberCompletedEventArgs(r, e, c, s)));
        }

        public SubscriberGroup[] GetAllSubscriberGroups(SubscriberGroupEntities entities)
        {
            return Call(svc => svc.GetAllSubscriberGroups(DeviceKey, (SubscriberGroup.Entities)(int)entities))?.ToArray();
        }

        public void GetAllSubscriberGroupsAsync(SubscriberGroupEntities entities) => GetAllSubscriberGroupsAsync(entities, null);

        public void GetAllSubscriberGroupsAsync(SubscriberGroupEntities entities, object userState)
        {
            CallAsync(() => GetAllSubscriberGroups(entities), userState,
                (r, e, c, s) => GetAllSubscriberGroupsCompleted?.Invoke(this, new GetAllSubscriberGroupsCompletedEventArgs(r, e, c, s)));
        }

        public Transaction[] GetAllTransactionsByCustomer(int customerId, TransactionEntities entities)
        {
            var wanted = (entities & TransactionEntities.TransactionLine) != 0 ? Transaction.Entities.TransactionLine : Transaction.Entities.None;
            return Call(svc => svc.GetAllTransactionsByCustomer(DeviceKey, customerId, wanted))?.ToArray();
        }

        public void GetAllTransactionsByCustomerAsync(int customerId, TransactionEntities entities) => GetAllTransactionsByCustomerAsync(customerId, entities, null);

        public void GetAllTransactionsByCustomerAsync(int customerId, TransactionEntities entities, object userState)
        {
            CallAsync(() => GetAllTransactionsByCustomer(customerId, entities), userState,
                (r, e, c, s) => GetAllTransactionsByCustomerCompleted?.Invoke(this, new GetAllTransactionsByCustomerCompletedEventArgs(r, e, c, s)));
        }

        public Order[] GetPickupOrdersByCustomer(int customerId, OrderEntities entities)
        {
            var wanted = (entities & OrderEntities.OrderPackage) != 0 ? Order.Entities.Packages : Order.Entities.None;
            return Call(svc => svc.GetPickupOrdersByCustomer(DeviceKey, customerId, wanted))?.ToArray();
        }

        public void GetPickupOrdersByCustomerAsync(int customerId, OrderEntities entities) => GetPickupOrdersByCustomerAsync(customerId, entities, null);

        public void GetPickupOrdersByCustomerAsync(int customerId, OrderEntities entities, object userState)
        {
            CallAsync(() => GetPickupOrdersByCustomer(customerId, entities), userState,
                (r, e, c, s) => GetPickupOrdersByCustomerCompleted?.Invoke(this, new GetPickupOrdersByCustomerCompletedEventArgs(r, e, c, s)));
        }

        public Club[] GetAllClubs(ClubEntities entities)
        {
            return Call(svc => svc.GetAllClubs(DeviceKey, (Club.Entities)(int)entities))?.ToArray();
        }

        public Location[] GetPickupLocations(int storeId, LocationEntities entities)
        {
            return Call(svc => svc.GetPickupLocations(DeviceKey, storeId, Location.Entities.None))?.ToArray();
        }

        public ShippingAddress[] GetAllShippingAddressesByCustomer(int customerId, ShippingAddressEntities entities)
        {
            return Call(svc => svc.GetAllShippingAddressesByCustomer(DeviceKey, customerId, ShippingAddress.Entities.None))?.ToArray();
        }

        public ShippingAddress SaveShippingAddress(ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, out ProblemReport[] problems)
        {
            List<ProblemReport> reports = null;
            var saved = Call(svc => svc.SaveShippingAddress(DeviceKey, shippingAddress, queueExceptions, createEntities, 0, out reports));
            problems = reports?.ToArray();
            return saved;
        }

        public ClubMembership SaveClubMembership(ClubMembership membership, bool queueExceptions, bool createEntities, out ProblemReport[] problems)
        {
            List<ProblemReport> reports = null;
            var saved = Call(svc => svc.SaveClubMembership(DeviceKey, membership, queueExceptions, createEntities, out reports));
            problems = reports?.ToArray();
            return saved;
        }

        public void SaveClubMembershipAsync(ClubMembership membership, bool queueExceptions, bool createEntities) => SaveClubMembershipAsync(membership, queueExceptions, createEntities, null);

        public void SaveClubMembershipAsync(ClubMembership membership, bool queueExceptions, bool createEntities, object userState)
        {
            ProblemReport[] problems = null;
            CallAsync(() => SaveClubMembership(membership, queueExceptions, createEntities, out problems), userState,
                (r, e, c, s) => SaveClubMembershipCompleted?.Invoke(this, new SaveClubMembershipCompletedEventArgs(r, problems, e, c, s)));
        }

        public void AddCustomerNote(int customerId, CustomerNote note)
        {
            Call(svc => { svc.AddCustomerNote(DeviceKey, customerId, note); return true; });
        }

        public void DeleteSubscriberGroupMembership(int id)
        {
            Call(svc => { svc.DeleteSubscriberGroupMembership(DeviceKey, id); return true; });
        }
    }

    public class LoadCustomerCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly Customer _result;
        public LoadCustomerCompletedEventArgs(Customer result, Exception error, bool cancelled, object userState) : base(error, cancelled, userState) { _result = result; }
        public Customer Result { get { RaiseExceptionIfNecessary(); return _result; } }
    }

    public delegate void LoadCustomerCompletedEventHandler(object sender, LoadCustomerCompletedEventArgs e);

    public class LoadCustomerFromAccountNumberCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly Customer _result;
        public LoadCustomerFromAccountNumberCompletedEventArgs(Customer result, Exception error, bool cancelled, object userState) : base(error, cancelled, userState) { _result = result; }
        public Customer Result { get { RaiseExceptionIfNecessary(); return _result; } }
    }

    public delegate void LoadCustomerFromAccountNumberCompletedEventHandler(object sender, LoadCustomerFromAccountNumberCompletedEventArgs e);

    public class GetAllSubscriberGroupsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly SubscriberGroup[] _result;
        public GetAllSubscriberGroupsCompletedEventArgs(SubscriberGroup[] result, Exception error, bool cancelled, object userState) : base(error, cancelled, userState) { _result = result; }
        public SubscriberGroup[] Result { get { RaiseExceptionIfNecessary(); return _result; } }
    }

    public delegate void GetAllSubscriberGroupsCompletedEventHandler(object sender, GetAllSubscriberGroupsCompletedEventArgs e);

    public class GetAllTransactionsByCustomerCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly Transaction[] _result;
        public GetAllTransactionsByCustomerCompletedEventArgs(Transaction[] result, Exception error, bool cancelled, object userState) : base(error, cancelled, userState) { _result = result; }
        public Transaction[] Result { get { RaiseExceptionIfNecessary(); return _result; } }
    }

    public delegate void GetAllTransactionsByCustomerCompletedEventHandler(object sender, GetAllTransactionsByCustomerCompletedEventArgs e);

    public class GetPickupOrdersByCustomerCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly Order[] _result;
        public GetPickupOrdersByCustomerCompletedEventArgs(Order[] result, Exception error, bool cancelled, object userState) : base(error, cancelled, userState) { _result = result; }
        public Order[] Result { get { RaiseExceptionIfNecessary(); return _result; } }
    }

    public delegate void GetPickupOrdersByCustomerCompletedEventHandler(object sender, GetPickupOrdersByCustomerCompletedEventArgs e);

    public class SaveClubMembershipCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly ClubMembership _result;
        private readonly ProblemReport[] _problems;
        public SaveClubMembershipCompletedEventArgs(ClubMembership result, ProblemReport[] problems, Exception error, bool cancelled, object userState) : base(error, cancelled, userState) { _result = result; _problems = problems; }
        public ClubMembership Result { get { RaiseExceptionIfNecessary(); return _result; } }
        public ProblemReport[] problems { get { RaiseExceptionIfNecessary(); return _problems; } }
    }

    public delegate void SaveClubMembershipCompletedEventHandler(object sender, SaveClubMembershipCompletedEventArgs e);
}

namespace LorlaVel.VSFramework.ReferenceEntityMgmt
{
    using LorlaVel.VSFramework.OrderProcessing;

    [Flags] public enum CountryEntities { None = 0, Synonyms = 1 }
    [Flags] public enum StateEntities { None = 0, Synonyms = 1 }

    public class Country
    {
        public int Id { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class State
    {
        public int Id { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class ReferenceEntityMgmtWse : LegacyServiceProxy
    {
        public Country[] GetAllCountries(CountryEntities entities)
        {
            return Call(svc => svc.GetAllCountries(DeviceKey, (OrderProcessing.Country.Entities)(int)entities))?
                .Select(c => new Country { Id = c.Id, Code = c.Code, Name = c.Name }).ToArray();
        }

        public State[] GetAllStates(StateEntities entities)
        {
            return Call(svc => svc.GetAllStates(DeviceKey, (OrderProcessing.State.Entities)(int)entities))?
                .Select(s => new State { Id = s.Id, Code = s.Code, Name = s.Name }).ToArray();
        }
    }
}
