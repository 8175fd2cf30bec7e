// Stand-in for the hosted order-processing service (see README): customers, notes, shipping addresses,
// payment methods, clubs, events, subscriber groups and alerts.
using System;
using System.Collections.Generic;
using System.Linq;
using LorlaVel.VSFramework.OrderProcessing;
using OP = LorlaVel.VSFramework.OrderProcessing;

namespace LoyaltyService
{
    public partial class OrderProcessingStandIn
    {
        private Customer FindCustomer(int id) => Data.Customers.FirstOrDefault(c => c.Id == id);

        private Customer FindCustomer(Guid uid) => Data.Customers.FirstOrDefault(c => c.Uid == uid);

        /// <summary>Finds a customer by account number, loyalty card number or email address.</summary>
        private Customer FindCustomer(string accountInfo) => string.IsNullOrWhiteSpace(accountInfo) ? null : Data.Customers.FirstOrDefault(c =>
            string.Equals(c.AccountNumber, accountInfo, StringComparison.OrdinalIgnoreCase) ||
            string.Equals(c.LoyaltyCardNumber, accountInfo, StringComparison.OrdinalIgnoreCase) ||
            string.Equals(c.EmailAddress, accountInfo, StringComparison.OrdinalIgnoreCase));

        /// <summary>A copy of the customer with the associated entities asked for.</summary>
        private Customer CustomerWith(Customer customer, Customer.Entities entities)
        {
            if (customer == null) return null;
            var copy = Copy(customer);
            var addresses = Data.ShippingAddresses.Where(a => a.CustomerId == customer.Id).ToList();
            copy.PrimaryShippingAddress = Copy(addresses.FirstOrDefault(a => a.IsPrimary));
            if ((entities & (Customer.Entities.CustomerAddress | Customer.Entities.ShippingAddress)) != 0)
                copy.ShippingAddresses = CopyAll(addresses).ToArray();
            if ((entities & Customer.Entities.PaymentMethod) != 0)
                copy.PaymentMethods = CopyAll(Data.PaymentMethods.Where(p => p.CustomerId == customer.Id)).ToArray();
            if ((entities & Customer.Entities.CustomerNote) != 0)
                copy.Notes = CopyAll(_state.Notes.Where(n => n.CustomerId == customer.Id).OrderByDescending(n => n.CreateDate));
            if ((entities & Customer.Entities.SubscriberGroupMembership) != 0)
                copy.GroupMemberships = Data.GroupMemberships.Where(m => m.CustomerId == customer.Id).Select(GroupMembershipWith).ToList();
            if ((entities & Customer.Entities.ClubMembership) != 0)
                copy.ClubMemberships = _state.ClubMemberships.Where(m => m.CustomerId == customer.Id).Select(ClubMembershipWith).ToList();
            if ((entities & Customer.Entities.EventMembership) != 0)
                copy.EventMemberships = _state.EventMemberships.Where(m => m.CustomerId == customer.Id).Select(EventMembershipWith).ToList();
            copy.ProgramMemberships = (entities & Customer.Entities.LoyaltyProgramMembership) != 0
                ? copy.ProgramMemberships ?? new List<LoyaltyProgramMembership>() : null;
            return copy;
        }

        public Customer LoadCustomer(string clientKey, int id, Customer.Entities entities) => Do(clientKey, d => CustomerWith(FindCustomer(id), entities));

        public Customer LoadCustomerFromUid(string clientKey, Guid uid, Customer.Entities entities) => Do(clientKey, d => CustomerWith(FindCustomer(uid), entities));

        public Customer LoadCustomerFromAccountNumber(string clientKey, string accountNumber, Customer.Entities entities) =>
            Do(clientKey, d => CustomerWith(Data.Customers.FirstOrDefault(c => string.Equals(c.AccountNumber, accountNumber, StringComparison.OrdinalIgnoreCase)), entities));

        public List<Customer> GetAllCustomersByEmailAddress(string clientKey, string emailAddress, Customer.Entities entities) => Do(clientKey, d =>
            Data.Customers.Where(c => !string.IsNullOrEmpty(emailAddress) && string.Equals(c.EmailAddress, emailAddress, StringComparison.OrdinalIgnoreCase))
                .Select(c => CustomerWith(c, entities)).ToList());

        private static bool Matches(string value, string wanted) =>
            string.IsNullOrWhiteSpace(wanted) || (value ?? "").IndexOf(wanted.Trim(), StringComparison.OrdinalIgnoreCase) >= 0;

        public List<Customer> CustomerSearch(string clientKey, SearchRestriction restriction, int maxRows, Customer.Entities associatedEntities) => Do(clientKey, d =>
            Data.Customers.Where(c => restriction == null ||
                    (Matches(c.FirstName, restriction.FirstName) && Matches(c.LastName, restriction.LastName) && Matches(c.AccountNumber, restriction.AccountNumber) &&
                     Matches(c.EmailAddress, restriction.EmailAddress) && Matches(c.ZipCode, restriction.ZipCode) &&
                     (Matches(c.Phone1, restriction.Phone) || Matches(c.Phone2, restriction.Phone) || Matches(c.MobilePhone, restriction.Phone))))
                .Take(maxRows > 0 ? maxRows : int.MaxValue).Select(c => CustomerWith(c, associatedEntities)).ToList());

        private static QuickSearchCustomer Quick(Customer c) => new QuickSearchCustomer
        {
            Id = c.Id, Uid = c.Uid, AccountNumber = c.AccountNumber, FirstName = c.FirstName, LastName = c.LastName,
            EmailAddress = c.EmailAddress, Phone1 = c.Phone1, ZipCode = c.ZipCode
        };

        private static IEnumerable<string> SearchFields(Customer c) => new[]
        {
            c.AccountNumber, c.FirstName, c.LastName, ((c.FirstName ?? "") + " " + (c.LastName ?? "")).Trim(), c.EmailAddress, c.Phone1, c.Phone2, c.MobilePhone, c.LoyaltyCardNumber
        };

        public List<QuickSearchCustomer> QuickCustomerSearch(string clientKey, string searchCriteria, int maxRows) => Do(clientKey, d =>
            Data.Customers.Where(c => !string.IsNullOrWhiteSpace(searchCriteria) && SearchFields(c).Any(f => Matches(f, searchCriteria) && !string.IsNullOrEmpty(f)))
                .Take(maxRows > 0 ? maxRows : int.MaxValue).Select(Quick).ToList());

        public List<QuickSearchCustomer> QuickCustomerSearchExact(string clientKey, string searchCriteria, int maxRows) => Do(clientKey, d =>
            Data.Customers.Where(c => SearchFields(c).Any(f => string.Equals(f, searchCriteria?.Trim(), StringComparison.OrdinalIgnoreCase)))
                .Take(maxRows > 0 ? maxRows : int.MaxValue).Select(Quick).ToList());

        /// <summary>Adds or updates the customer; a customer needs a first or last name, and an account number no other customer has.</summary>
        private Customer StoreCustomer(Customer customer, List<ProblemReport> problems)
        {
            if (customer == null)
            {
                problems.Add(Problem("Customer", "No customer was sent."));
                return null;
            }
            if (string.IsNullOrWhiteSpace(customer.FirstName) && string.IsNullOrWhiteSpace(customer.LastName))
                problems.Add(Problem("LastName", "A customer needs a first or last name."));
            if (!string.IsNullOrWhiteSpace(customer.AccountNumber) &&
                Data.Customers.Any(c => c.Id != customer.Id && string.Equals(c.AccountNumber, customer.AccountNumber, StringComparison.OrdinalIgnoreCase)))
                problems.Add(Problem("AccountNumber", "Account number " + customer.AccountNumber + " belongs to another customer."));
            var existing = customer.Id != 0 ? FindCustomer(customer.Id) : null;
            if (customer.Id != 0 && existing == null)
                problems.Add(Problem("Id", "Customer " + customer.Id + " was not found."));
            if (problems.Count > 0)
                return null;

            var stored = Copy(customer);
            stored.Notes = null;
            stored.ClubMemberships = null;
            stored.EventMemberships = null;
            stored.GroupMemberships = null;
            stored.ShippingAddresses = null;
            stored.PaymentMethods = null;
            stored.PrimaryShippingAddress = null;
            if (existing == null)
            {
                stored.Id = _state.NextId();
                if (stored.Uid == Guid.Empty) stored.Uid = Guid.NewGuid();
                if (string.IsNullOrWhiteSpace(stored.AccountNumber)) stored.AccountNumber = "C" + stored.Id;
                stored.ProgramMemberships = null;
                Data.Customers.Add(stored);
            }
            else
            {
                // Program memberships are the service's own; a save doesn't change them.
                stored.Uid = existing.Uid;
                stored.ProgramMemberships = existing.ProgramMemberships;
                Data.Customers[Data.Customers.IndexOf(existing)] = stored;
            }
            return stored;
        }

        public Customer SaveCustomer(string clientKey, Customer customer, bool queueExceptions, bool createNeededEntities, int options, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            var saved = Do(clientKey, d => CustomerWith(StoreCustomer(customer, reports), Customer.Entities.None));
            ToEngine(saved);
            return saved;
        }

        public Customer QuickSignup(string clientKey, Customer searchCustomer, string cashierCode, CustomerSignupPoints signupSource, Customer.Entities associatedEntities,
            List<int> groupsToJoin, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            var signedUp = Do(clientKey, d =>
            {
                // A customer already known by account number or email address is signed up again rather than twice.
                var customer = FindCustomer(searchCustomer?.AccountNumber) ?? FindCustomer(searchCustomer?.EmailAddress) ?? StoreCustomer(searchCustomer, reports);
                if (customer == null) return null;
                foreach (var groupId in groupsToJoin ?? new List<int>())
                {
                    if (Data.SubscriberGroups.All(g => g.Id != groupId))
                        reports.Add(Problem("groupsToJoin", "Group " + groupId + " was not found."));
                    else if (!Data.GroupMemberships.Any(m => m.CustomerId == customer.Id && m.SubscriberGroupId == groupId))
                        Data.GroupMemberships.Add(new SubscriberGroupMembership { Id = _state.NextId(), CustomerId = customer.Id, SubscriberGroupId = groupId, Created = DateTime.Now });
                }
                return CustomerWith(customer, associatedEntities);
            });
            ToEngine(signedUp);
            return signedUp;
        }

        public bool CustomerAgeVerified(string clientKey, int customerId, Customer.AgeVerificationMethod method, string verifiedBy, DateTime? verificationDate, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                var customer = FindCustomer(customerId);
                if (customer == null)
                {
                    reports.Add(Problem("customerId", "Customer " + customerId + " was not found."));
                    return false;
                }
                customer.AgeVerification = method;
                customer.AgeVerifiedBy = verifiedBy;
                customer.AgeVerificationDate = verificationDate ?? DateTime.Now;
                return true;
            });
        }

        public void AddCustomerNote(string clientKey, int customerId, CustomerNote note) => Do(clientKey, d =>
        {
            if (FindCustomer(customerId) == null)
                throw new System.ServiceModel.FaultException("Customer " + customerId + " was not found.");
            var stored = Copy(note) ?? new CustomerNote();
            stored.Id = _state.NextId();
            stored.CustomerId = customerId;
            if (stored.CreateDate == default(DateTime)) stored.CreateDate = DateTime.UtcNow;
            _state.Notes.Add(stored);
        });

        // ---- shipping addresses and payment methods ----

        public List<ShippingAddress> GetAllShippingAddressesByCustomer(string clientKey, int customerId, ShippingAddress.Entities entities) =>
            Do(clientKey, d => CopyAll(Data.ShippingAddresses.Where(a => a.CustomerId == customerId)));

        public List<ShippingAddress> GetAllShippingAddressesByCustomerUid(string clientKey, Guid customerUid, ShippingAddress.Entities entities) =>
            Do(clientKey, d => CopyAll(Data.ShippingAddresses.Where(a => a.CustomerId == (FindCustomer(customerUid)?.Id ?? -1))));

        public ShippingAddress SaveShippingAddress(string clientKey, ShippingAddress shippingAddress, bool queueExceptions, bool createEntities, int saveOptions, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                if (shippingAddress == null || FindCustomer(shippingAddress.CustomerId) == null)
                    reports.Add(Problem("CustomerId", "The address belongs to no known customer."));
                else if (string.IsNullOrWhiteSpace(shippingAddress.Address1) || string.IsNullOrWhiteSpace(shippingAddress.City))
                    reports.Add(Problem("Address1", "An address needs a street and a city."));
                if (reports.Count > 0) return null;

                var stored = Copy(shippingAddress);
                var existing = Data.ShippingAddresses.FirstOrDefault(a => a.Id == stored.Id && stored.Id != 0);
                if (existing != null)
                    Data.ShippingAddresses[Data.ShippingAddresses.IndexOf(existing)] = stored;
                else
                {
                    stored.Id = _state.NextId();
                    stored.IsPrimary = stored.IsPrimary || Data.ShippingAddresses.All(a => a.CustomerId != stored.CustomerId);
                    Data.ShippingAddresses.Add(stored);
                }
                if (stored.IsPrimary)
                    foreach (var other in Data.ShippingAddresses.Where(a => a.CustomerId == stored.CustomerId && a != stored))
                        other.IsPrimary = false;
                return Copy(stored);
            });
        }

        public void DeleteShippingAddress(string clientKey, int id) => Do(clientKey, d => { Data.ShippingAddresses.RemoveAll(a => a.Id == id); });

        public bool MakeShippingAddressPrimary(string clientKey, int addressId) => Do(clientKey, d =>
        {
            var address = Data.ShippingAddresses.FirstOrDefault(a => a.Id == addressId);
            if (address == null) return false;
            foreach (var a in Data.ShippingAddresses.Where(a => a.CustomerId == address.CustomerId))
                a.IsPrimary = a == address;
            return true;
        });

        public List<PaymentMethod> GetStorePaymentMethodsByCustomer(string clientKey, int storeId, int customerId, PaymentMethod.Entities entities) =>
            Do(clientKey, d => CopyAll(Data.PaymentMethods.Where(p => p.CustomerId == customerId)));

        public PaymentMethod SavePaymentMethod(string clientKey, int storeId, PaymentMethod method, bool queueExceptions, bool createEntities, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                if (method == null || FindCustomer(method.CustomerId) == null)
                {
                    reports.Add(Problem("CustomerId", "The payment method belongs to no known customer."));
                    return null;
                }
                var stored = Copy(method);
                var existing = Data.PaymentMethods.FirstOrDefault(p => p.Id == stored.Id && stored.Id != 0);
                if (existing != null)
                    Data.PaymentMethods[Data.PaymentMethods.IndexOf(existing)] = stored;
                else
                {
                    stored.Id = _state.NextId();
                    Data.PaymentMethods.Add(stored);
                }
                return Copy(stored);
            });
        }

        // ---- clubs, events, subscriber groups ----

        private Club ClubWith(Club club, Club.Entities entities)
        {
            var copy = Copy(club);
            if ((entities & Club.Entities.CodeDefinitions) == 0) copy.CodeDefinitions = null;
            return copy;
        }

        public List<Club> GetAllClubs(string clientKey, Club.Entities entities) => Do(clientKey, d => Data.Clubs.Select(c => ClubWith(c, entities)).ToList());

        private ClubMembership ClubMembershipWith(ClubMembership membership)
        {
            var copy = Copy(membership);
            var club = Data.Clubs.FirstOrDefault(c => c.Id == membership.ClubId);
            copy.Club = club == null ? null : ClubWith(club, Club.Entities.None);
            copy.ShippingAddress = Copy(Data.ShippingAddresses.FirstOrDefault(a => a.Id == membership.ShippingAddressId));
            copy.PaymentMethod = Copy(Data.PaymentMethods.FirstOrDefault(p => p.Id == membership.PaymentMethodId));
            copy.InventoryLocation = Copy(Data.Locations.FirstOrDefault(l => l.Id == membership.InventoryLocationId));
            return copy;
        }

        public ClubMembership SaveClubMembership(string clientKey, ClubMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                if (membership == null || Data.Clubs.All(c => c.Id != membership.ClubId))
                    reports.Add(Problem("ClubId", "The club was not found."));
                else if (FindCustomer(membership.CustomerId) == null)
                    reports.Add(Problem("CustomerId", "The member was not found."));
                if (reports.Count > 0) return null;

                var stored = Copy(membership);
                stored.Club = null;
                stored.Customer = null;
                stored.Sponsor = null;
                stored.Referral = null;
                stored.ShippingAddress = null;
                stored.PaymentMethod = null;
                stored.InventoryLocation = null;
                var existing = _state.ClubMemberships.FirstOrDefault(m => m.Id == stored.Id && stored.Id != 0);
                if (existing != null)
                    _state.ClubMemberships[_state.ClubMemberships.IndexOf(existing)] = stored;
                else
                {
                    stored.Id = _state.NextId();
                    if (stored.StartDate == default(DateTime)) stored.StartDate = DateTime.Today;
                    _state.ClubMemberships.Add(stored);
                }
                return ClubMembershipWith(stored);
            });
        }

        public List<Event> GetAllEvents(string clientKey, Event.Entities entities) => Do(clientKey, d => CopyAll(Data.Events));

        private EventMembership EventMembershipWith(EventMembership membership)
        {
            var copy = Copy(membership);
            copy.Event = Copy(Data.Events.FirstOrDefault(e => e.Id == membership.EventId));
            return copy;
        }

        public EventMembership SaveEventMembership(string clientKey, EventMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                if (membership == null || Data.Events.All(e => e.Id != membership.EventId))
                    reports.Add(Problem("EventId", "The event was not found."));
                else if (FindCustomer(membership.CustomerId) == null)
                    reports.Add(Problem("CustomerId", "The customer was not found."));
                if (reports.Count > 0) return null;
                var stored = Copy(membership);
                stored.Event = null;
                stored.Id = _state.NextId();
                stored.Created = DateTime.Now;
                _state.EventMemberships.Add(stored);
                return EventMembershipWith(stored);
            });
        }

        public List<SubscriberGroup> GetAllSubscriberGroups(string clientKey, SubscriberGroup.Entities entities) => Do(clientKey, d => CopyAll(Data.SubscriberGroups));

        public List<SubscriberGroup> GetAvailableStoreSubscriberGroups(string clientKey, CustomerSignupPoints points, SubscriberGroup.Entities entities) => Do(clientKey, d =>
        {
            var allowed = points == CustomerSignupPoints.POS ? SubscriberGroup.AllowedSignupMethods.POS
                : points == CustomerSignupPoints.Web ? SubscriberGroup.AllowedSignupMethods.Web : SubscriberGroup.AllowedSignupMethods.None;
            return CopyAll(Data.SubscriberGroups.Where(g => (g.SignupAllowed & allowed) != 0));
        });

        private SubscriberGroupMembership GroupMembershipWith(SubscriberGroupMembership membership)
        {
            var copy = Copy(membership);
            copy.SubscriberGroup = Copy(Data.SubscriberGroups.FirstOrDefault(g => g.Id == membership.SubscriberGroupId));
            return copy;
        }

        public List<SubscriberGroupMembership> GetAllSubscriberGroupMembershipsByCustomer(string clientKey, int id, SubscriberGroupMembership.Entities entities) =>
            Do(clientKey, d => Data.GroupMemberships.Where(m => m.CustomerId == id).Select(GroupMembershipWith).ToList());

        public SubscriberGroupMembership SaveSubscriberGroupMembership(string clientKey, SubscriberGroupMembership membership, bool queueExceptions, bool createEntities, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                var groupId = membership?.SubscriberGroupId != 0 ? membership?.SubscriberGroupId ?? 0 : membership.SubscriberGroup?.Id ?? 0;
                if (Data.SubscriberGroups.All(g => g.Id != groupId))
                    reports.Add(Problem("SubscriberGroupId", "The group was not found."));
                else if (FindCustomer(membership.CustomerId) == null)
                    reports.Add(Problem("CustomerId", "The customer was not found."));
                else if (Data.GroupMemberships.Any(m => m.CustomerId == membership.CustomerId && m.SubscriberGroupId == groupId && m.Id != membership.Id))
                    reports.Add(Problem("SubscriberGroupId", "The customer is already in this group."));
                if (reports.Count > 0) return null;
                var stored = Copy(membership);
                stored.SubscriberGroup = null;
                stored.SubscriberGroupId = groupId;
                var existing = Data.GroupMemberships.FirstOrDefault(m => m.Id == stored.Id && stored.Id != 0);
                if (existing != null)
                    Data.GroupMemberships[Data.GroupMemberships.IndexOf(existing)] = stored;
                else
                {
                    stored.Id = _state.NextId();
                    stored.Created = DateTime.Now;
                    Data.GroupMemberships.Add(stored);
                }
                return GroupMembershipWith(stored);
            });
        }

        public void DeleteSubscriberGroupMembership(string clientKey, int id) => Do(clientKey, d => { Data.GroupMemberships.RemoveAll(m => m.Id == id); });

        // ---- alerts ----

        public List<AlertNotification> GetActiveAlertNotifications(string clientKey, int customerId) =>
            Do(clientKey, d => CopyAll(Data.AlertNotifications.Where(a => a.CustomerId == customerId && a.Acknowledged == null)));

        public bool AcknowledgeAlertNotification(string clientKey, int notificationId, string externalUser, DateTime utcNow, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                var alert = Data.AlertNotifications.FirstOrDefault(a => a.Id == notificationId);
                if (alert == null)
                    reports.Add(Problem("notificationId", "Alert " + notificationId + " was not found."));
                else if (alert.Acknowledged != null)
                    reports.Add(Problem("notificationId", "Alert " + notificationId + " was already acknowledged."));
                if (reports.Count > 0) return false;
                alert.Acknowledged = utcNow;
                alert.AcknowledgedBy = externalUser;
                return true;
            });
        }
    }
}
