using System;
using System.Collections.Generic;
using lorlaVel.Connectors.LoyaltyEngine.Entities;
using lorlaVel.Entities.Customers;

namespace lorlaVel.Connectors.LoyaltyEngine
{
    /// <summary>
    /// A point-of-sale cart as sent for calculation and as the engine returns it. The engine keeps
    /// the cart by Uid (or by the Token it handed out) and fills the prices and totals.
    /// </summary>
    public class Cart
    {
        public Guid Uid { get; set; }
        public string Token { get; set; }
        public string ChannelCode { get; set; }
        public string PriceLevelCode { get; set; }
        public string CashierCode { get; set; }
        public string ReferenceNumber { get; set; }
        public string Comment { get; set; }
        public Customer Customer { get; set; }
        public IList<CartLine> Lines { get; set; } = new List<CartLine>();
        public IList<CartPayment> Payments { get; set; } = new List<CartPayment>();
        public IList<CartShipment> Shipments { get; set; } = new List<CartShipment>();
        /// <summary>
        /// Coupon codes applied to the cart.
        /// </summary>
        public IList<string> CouponCodes { get; set; } = new List<string>();
        public decimal Subtotal { get; set; }
        public decimal Discount { get; set; }
        public decimal Total { get; set; }
    }

    public class CartPayment
    {
        public bool Captured { get; set; }
        public decimal Amount { get; set; }
        public string TenderCode { get; set; }
    }

    /// <summary>
    /// One shipment of an order; Recipient is who and where it ships to.
    /// </summary>
    public class CartShipment
    {
        public PartySummary Recipient { get; set; }
        public string ShipServiceCode { get; set; }

        /// <summary>
        /// The recipient's address, under the name older callers read.
        /// </summary>
        public Address Address => Recipient?.Address;
    }

    public class PartySummary : IPartySummary
    {
        public string Title { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string CompanyName { get; set; }
        public Address Address { get; set; }
        public string Phone { get; set; }
        public string EmailAddress { get; set; }
    }
}

namespace lorlaVel.Connectors.LoyaltyEngine.Entities
{
    /// <summary>
    /// One line of a cart. The POS sends product, quantity and its price; the engine returns the
    /// unit price it applies and the per-unit discounts, line rules first, then the order's share.
    /// </summary>
    public class CartLine
    {
        /// <summary>
        /// The POS's own key for the line, returned unchanged.
        /// </summary>
        public string ExternalKey { get; set; }
        public string ProductCode { get; set; }
        public string ProductName { get; set; }
        public decimal Quantity { get; set; }
        public decimal Price { get; set; }
        public decimal SalePrice { get; set; }
        public decimal Discount { get; set; }
        public decimal OrderDiscount { get; set; }
        /// <summary>
        /// SalePrice less both discounts.
        /// </summary>
        public decimal NetPrice { get; set; }
        /// <summary>
        /// The code of the rule that discounted the line.
        /// </summary>
        public string DiscountReasonCode { get; set; }
        public IList<CartTaxDetail> TaxDetails { get; set; } = new List<CartTaxDetail>();
    }

    /// <summary>
    /// One tax on a line, as an amount for the whole line.
    /// </summary>
    public class CartTaxDetail
    {
        public string TaxCode { get; set; }
        public decimal Amount { get; set; }
    }
}
