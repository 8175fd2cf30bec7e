/*
 * Plain data shapes for the grid API: frequent-buyer rule and product balances, inventory
 * locations and customer shipping addresses, which GridService's resources fill from its
 * responses.
 */
using System;

namespace lorlaVel.Connectors.Grid
{
    public class FrequentBuyerProgramBalance
    {
        public Guid RuleUid { get; set; }
        public string RuleCode { get; set; }
        public string RuleName { get; set; }
    }

    public class FrequentBuyerProductBalance
    {
        public Guid ProductUid { get; set; }
        public string ProductCode { get; set; }
        public string ProductName { get; set; }
        /// <summary>
        /// Decimal, so a balance can hold a fractional amount such as 2.5 units.
        /// </summary>
        public decimal Quantity { get; set; }
    }

    public class InventoryLocation
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }
}

namespace lorlaVel.Connectors.Grid.Customers
{
    /// <summary>
    /// Identified by Uid; this is the shape of each item GetShippingAddressesAsync returns.
    /// </summary>
    public class ShippingAddress
    {
        public Guid Uid { get; set; }
        public string Title { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Company { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string PostalCode { get; set; }
        public string Country { get; set; }
        public string Phone1 { get; set; }
        public string EmailAddress { get; set; }
        /// <summary>
        /// Nullable, so it has three states: true, false, or null when the value was not set.
        /// </summary>
        public bool? IsPrimary { get; set; }
    }
}
