using System;
using System.Collections.Generic;

namespace lorlaVel.Connectors.LoyaltyEngine
{
    /// <summary>
    /// CartUid names the cart when Cart.Uid is empty.
    /// </summary>
    public class CalculateCartCommand
    {
        public Guid Uid { get; set; }
        public Guid CartUid { get; set; }
        public Cart Cart { get; set; }
    }

    /// <summary>
    /// The calculation request under its older name.
    /// </summary>
    public class CartCalculation : CalculateCartCommand
    {
    }

    public class ApproveCartCommand
    {
        public Guid Uid { get; set; }
        public Guid CartUid { get; set; }
    }

    public class CommitCartCommand
    {
        public Guid Uid { get; set; }
        public Guid CartUid { get; set; }
        public IList<CartPayment> Payments { get; set; } = new List<CartPayment>();
        public string CartSourceExternalId { get; set; }
    }

    public class AddRuleExclusionsCommand
    {
        public Guid Uid { get; set; }
        public Guid CartUid { get; set; }
        public List<Rule> Rules { get; set; } = new List<Rule>();
    }

    public class RemoveRuleExclusionsCommand
    {
        public Guid Uid { get; set; }
        public Guid CartUid { get; set; }
        public List<Rule> Rules { get; set; } = new List<Rule>();
    }

    /// <summary>
    /// Coupon codes the next calculation of the cart applies.
    /// </summary>
    public class AddCouponsCommand
    {
        public Guid Uid { get; set; }
        public Guid CartUid { get; set; }
        public IList<string> CouponCodes { get; set; } = new List<string>();
    }

    public class SaveCustomerCommand
    {
        public Guid Uid { get; set; }
        public Customer Customer { get; set; }
    }

    /// <summary>
    /// What a command that saves an entity returns: the entity as stored.
    /// </summary>
    public class CommandResult<TEntity>
    {
        public Guid Uid { get; set; }
        public TEntity Entity { get; set; }
    }
}
