/*
 * Result shapes the loyalty engine sends back for cart operations. CalculatedCart comes from
 * calculation, lookup, customer removal, rule exclusion and coupon calls; CartApproval comes from
 * approval; and CartCommitment comes from commit. TransactionLoyaltySummary gathers what the rules
 * applied, and its lists hold small records that carry rule or coupon identity. Every list starts
 * empty rather than null, so an object built in code can be enumerated at once.
 */
using System;
using System.Collections.Generic;
using lorlaVel.Entities;

namespace lorlaVel.Connectors.LoyaltyEngine
{
    public class CalculatedCart
    {
        public Cart Cart { get; set; }
        /// <summary>
        /// Starts as an empty summary, so LoyaltySummary is not null on a newly built
        /// CalculatedCart.
        /// </summary>
        public TransactionLoyaltySummary LoyaltySummary { get; set; } = new TransactionLoyaltySummary();
    }

    /// <summary>
    /// What the rules did to a cart: prices and discounts applied, coupons, loyalty earned and
    /// used, and the rules excluded for it.
    /// </summary>
    public class TransactionLoyaltySummary
    {
        public IList<CartPrice> AppliedPrices { get; set; } = new List<CartPrice>();
        public IList<CartDiscount> AppliedDiscounts { get; set; } = new List<CartDiscount>();
        public IList<CartCoupon> AppliedCoupons { get; set; } = new List<CartCoupon>();
        public IList<Rule> AppliedPromotions { get; set; } = new List<Rule>();
        public IList<CouponAccrual> AwardedCoupons { get; set; } = new List<CouponAccrual>();
        /// <summary>
        /// This is the same Rule shape that the add and remove exclusion commands send, so a rule
        /// read here can be passed back to remove its exclusion.
        /// </summary>
        public IList<Rule> RuleExclusions { get; set; } = new List<Rule>();
        public IList<Alert> Alerts { get; set; } = new List<Alert>();
        public int LoyaltyPointsAccrued { get; set; }
        public int LoyaltyPointsUsed { get; set; }
        public int LoyaltyCurrencyAccrued { get; set; }
    }

    /// <summary>
    /// A rule's code and name, as listed under an older name.
    /// </summary>
    public class LoyaltyDescription
    {
        public string Code { get; set; }
        public string Name { get; set; }
    }

    /// <summary>
    /// Takes Code and Name from LoyaltyDescription; RuleUid ties the price to its rule, and
    /// ProductCode ties it to the product it prices.
    /// </summary>
    public class CartPrice : LoyaltyDescription
    {
        public Guid RuleUid { get; set; }
        public string ProductCode { get; set; }
        public decimal Price { get; set; }
    }

    public class CartDiscount : LoyaltyDescription
    {
        public Guid RuleUid { get; set; }
        public decimal Amount { get; set; }
    }

    /// <summary>
    /// A coupon as listed under an older name.
    /// </summary>
    public class Promotion
    {
        public string DisplayName { get; set; }
        public bool Redeemed { get; set; }
    }

    /// <summary>
    /// Adds Code and Message to the DisplayName and Redeemed fields it inherits from Promotion.
    /// </summary>
    public class CartCoupon : Promotion
    {
        public string Code { get; set; }
        public string Message { get; set; }
    }

    public class CouponAccrual
    {
        public string DisplayName { get; set; }
        public int Quantity { get; set; }
    }

    public class Rule
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class CartApproval
    {
        public Guid CartUid { get; set; }
        public bool Approved { get; set; }
        public IList<Alert> Alerts { get; set; } = new List<Alert>();
    }

    public class CartCommitment
    {
        public Cart Cart { get; set; }
        public int LoyaltyPointsAccrued { get; set; }
        public int LoyaltyPointsRedeemed { get; set; }
        public decimal LoyaltyCurrencyAccrued { get; set; }
        public IList<string> ReceiptMessage { get; set; } = new List<string>();
    }
}
