/*
 * A loyalty customer as the engine reads and saves it, together with the membership summaries it
 * carries. Customer travels inside a cart and in SaveCustomerCommand, and it comes back from
 * CustomerResource lookups and searches. Club, program and group memberships each wrap a
 * NamedEntity, one shared Uid, Code and Name shape, so code that lists memberships reads the name
 * the same way for all three.
 */
using System;
using System.Collections.Generic;
using lorlaVel.Entities.Customers;

namespace lorlaVel.Connectors.LoyaltyEngine
{
    /// <summary>
    /// A loyalty customer with balances and memberships. Address holds the postal address; the
    /// flat Address1..Country fields are the same address for callers that read it flat.
    /// </summary>
    public class Customer
    {
        /// <summary>
        /// Uid is the value the lookup route takes. Id and Code are further identifiers, and
        /// SearchAsync takes a code.
        /// </summary>
        public Guid Uid { get; set; }
        public int Id { get; set; }
        public string Code { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string CompanyName { get; set; }
        public string EmailAddress { get; set; }
        public string Phone1 { get; set; }
        public string LoyaltyCardNumber { get; set; }
        public Address Address { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string PostalCode { get; set; }
        public string Country { get; set; }
        /// <summary>
        /// Null when no birth date is held.
        /// </summary>
        public DateTime? BirthDate { get; set; }
        public bool WebAccount { get; set; }
        public int CurrentLoyaltyPoints { get; set; }
        /// <summary>
        /// Decimal, unlike the int point balance above.
        /// </summary>
        public decimal CurrentLoyaltyCurrency { get; set; }
        public IList<ClubMembershipSummary> ClubMemberships { get; set; } = new List<ClubMembershipSummary>();
        public IList<ProgramMembershipSummary> LoyaltyProgramMemberships { get; set; } = new List<ProgramMembershipSummary>();
        public IList<GroupMembershipSummary> SubscriberGroupMemberships { get; set; } = new List<GroupMembershipSummary>();
    }

    public class NamedEntity
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class ClubMembershipSummary
    {
        public NamedEntity Club { get; set; }
        public string Status { get; set; }
        /// <summary>
        /// Null when the membership has no expiration date set.
        /// </summary>
        public DateTime? ExpirationDate { get; set; }
    }

    public class ProgramMembershipSummary
    {
        public NamedEntity Program { get; set; }
    }

    public class GroupMembershipSummary
    {
        public NamedEntity Group { get; set; }
    }
}
