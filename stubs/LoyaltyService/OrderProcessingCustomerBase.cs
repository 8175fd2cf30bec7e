// Stand-in for the hosted services (see README): one customer base. Customers the order-processing service saves
// go into the loyalty engine's state too, and customers saved through the loyalty engine's REST API, and the
// loyalty points and currency it books, come into the order-processing state, matched by Uid.
using System;
using System.Linq;
using LorlaVel.VSFramework.OrderProcessing;
using EngineCustomer = lorlaVel.Connectors.LoyaltyEngine.Customer;

namespace LoyaltyService
{
    public partial class OrderProcessingStandIn
    {
        private LoyaltyState _loyalty;

        /// <summary>Shares the customer base with the loyalty engine's state.</summary>
        public void ShareCustomersWith(LoyaltyState loyalty)
        {
            _loyalty = loyalty;
            loyalty.CustomerSaved += FromEngine;
            loyalty.BalancesChanged += BalancesFromEngine;
        }

        /// <summary>Hands a customer this service saved to the loyalty engine (outside this service's lock).</summary>
        private void ToEngine(Customer saved)
        {
            if (_loyalty == null || saved == null) return;
            lock (_loyalty)
            {
                var existing = _loyalty.Seed.Customers.FirstOrDefault(c => c.Uid == saved.Uid);
                _loyalty.UpsertCustomer(new EngineCustomer
                {
                    Uid = saved.Uid, Id = saved.Id, Code = saved.AccountNumber, FirstName = saved.FirstName, LastName = saved.LastName,
                    CompanyName = saved.CompanyName, EmailAddress = saved.EmailAddress, Phone1 = saved.Phone1, LoyaltyCardNumber = saved.LoyaltyCardNumber,
                    Address = existing?.Address, Address1 = saved.Address1, Address2 = saved.Address2, City = saved.City, State = saved.State,
                    PostalCode = saved.ZipCode, Country = saved.Country, BirthDate = saved.BirthDate
                });
            }
        }

        /// <summary>Takes a customer saved through the loyalty engine into this service's customers.</summary>
        private void FromEngine(EngineCustomer sent)
        {
            lock (_lock)
            {
                var customer = Data.Customers.FirstOrDefault(c => c.Uid == sent.Uid);
                if (customer == null)
                {
                    customer = new Customer { Uid = sent.Uid, Id = Data.Customers.Any(c => c.Id == sent.Id) || sent.Id == 0 ? _state.NextId() : _state.Reserve(sent.Id) };
                    Data.Customers.Add(customer);
                }
                customer.AccountNumber = string.IsNullOrEmpty(sent.Code) ? customer.AccountNumber ?? "C" + customer.Id : sent.Code;
                customer.FirstName = sent.FirstName;
                customer.LastName = sent.LastName;
                customer.CompanyName = sent.CompanyName;
                customer.EmailAddress = sent.EmailAddress;
                customer.Phone1 = sent.Phone1;
                customer.LoyaltyCardNumber = sent.LoyaltyCardNumber ?? customer.LoyaltyCardNumber;
                customer.Address1 = sent.Address1;
                customer.Address2 = sent.Address2;
                customer.City = sent.City;
                customer.State = sent.State;
                customer.ZipCode = sent.PostalCode;
                customer.Country = sent.Country;
                customer.BirthDate = sent.BirthDate ?? customer.BirthDate;
            }
        }

        /// <summary>Takes the loyalty points and currency the loyalty engine booked as this service's customer's.</summary>
        private void BalancesFromEngine(EngineCustomer changed)
        {
            lock (_lock)
            {
                var customer = Data.Customers.FirstOrDefault(c => c.Uid == changed.Uid);
                if (customer == null) return;
                customer.LoyaltyPoints = changed.CurrentLoyaltyPoints;
                customer.LoyaltyDollars = changed.CurrentLoyaltyCurrency;
            }
        }
    }
}
