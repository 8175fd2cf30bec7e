// Stand-in for the hosted loyalty engine (see README): carts. A calculation prices the lines
// with the seeded price rules, applies the discount rules (coupons, exclusions, customer and
// subtotal conditions) and works out the points and currency a customer earns and uses; commit
// books them on the customer.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Connectors.LoyaltyEngine.Entities;
using lorlaVel.Entities;

namespace LoyaltyService
{
    public partial class LoyaltyState
    {
        private class CartState
        {
            public Cart Cart;
            public List<Rule> Exclusions = new List<Rule>();
            public CalculatedCart Calculated;
            public bool Committed;
        }

        private readonly Dictionary<Guid, CartState> _carts = new Dictionary<Guid, CartState>();

        private CartState FindCart(Guid uid) => _carts.TryGetValue(uid, out var state) ? state : throw NotFound("Cart " + uid);

        private CartState CartOrNew(Guid uid)
        {
            if (!_carts.TryGetValue(uid, out var state))
                _carts[uid] = state = new CartState { Cart = new Cart { Uid = uid } };
            return state;
        }

        /// <summary>
        /// The cart is known by its Uid, else by the token an earlier calculation returned, else it
        /// is new. What the POS doesn't send (customer, shipments, coupons) is kept from before.
        /// </summary>
        public CalculatedCart Calculate(CalculateCartCommand command)
        {
            var sent = command.Cart ?? throw new ServiceException(HttpStatusCode.BadRequest, "CartRequired", "A cart is required.");
            var uid = sent.Uid != Guid.Empty ? sent.Uid : command.CartUid;
            if (uid == Guid.Empty && Guid.TryParseExact(sent.Token ?? "", "N", out var fromToken) && _carts.ContainsKey(fromToken))
                uid = fromToken;
            if (uid == Guid.Empty)
                uid = Guid.NewGuid();

            var state = CartOrNew(uid);
            if (state.Committed)
                throw new ServiceException(HttpStatusCode.Conflict, "CartCommitted", "Cart " + uid + " is already committed.");
            var earlier = state.Cart;
            sent.Uid = uid;
            sent.Customer = ResolveCustomer(sent.Customer) ?? earlier.Customer;
            sent.Shipments = sent.Shipments?.Count > 0 ? sent.Shipments : earlier.Shipments;
            sent.CouponCodes = (sent.CouponCodes ?? new List<string>()).Union(earlier.CouponCodes).ToList();
            sent.Lines = sent.Lines ?? new List<CartLine>();
            sent.Payments = sent.Payments ?? new List<CartPayment>();
            state.Cart = sent;
            return Recalculate(state);
        }

        /// <summary>
        /// A sent customer is matched to a known one by Uid, else by Code; an unknown one is kept
        /// as sent.
        /// </summary>
        private Customer ResolveCustomer(Customer sent)
        {
            if (sent == null)
                return null;
            return (Customer)Seed.Customers.FirstOrDefault(c => sent.Uid != Guid.Empty && c.Uid == sent.Uid)
                ?? (Customer)Seed.Customers.FirstOrDefault(c => !string.IsNullOrEmpty(sent.Code) && c.Code == sent.Code)
                ?? sent;
        }

        private CalculatedCart Recalculate(CartState state)
        {
            var cart = state.Cart;
            var summary = new TransactionLoyaltySummary { RuleExclusions = state.Exclusions.ToList() };
            var customer = cart.Customer != null && cart.Customer.Uid != Guid.Empty ? Seed.Customers.FirstOrDefault(c => c.Uid == cart.Customer.Uid) : null;

            // Line and order discounts are worked out as line totals, then given per unit.
            var lineDiscount = cart.Lines.ToDictionary(l => l, l => 0m);
            var orderDiscount = cart.Lines.ToDictionary(l => l, l => 0m);
            foreach (var line in cart.Lines)
            {
                line.SalePrice = line.Price;
                line.DiscountReasonCode = null;
                // A returned line (negative quantity) keeps the price it was sold at, as discounts leave it too.
                var priceRule = line.Quantity <= 0 ? null : Seed.PriceRules.FirstOrDefault(r => Same(r.ProductCode, line.ProductCode) && (r.PriceLevelCode == null || Same(r.PriceLevelCode, cart.PriceLevelCode)) && !IsExcluded(state, r.Uid, r.Code));
                if (priceRule != null)
                {
                    line.SalePrice = priceRule.Price;
                    if (!summary.AppliedPrices.Any(p => p.RuleUid == priceRule.Uid))
                        summary.AppliedPrices.Add(new CartPrice { RuleUid = priceRule.Uid, Code = priceRule.Code, Name = priceRule.Name, ProductCode = priceRule.ProductCode, Price = priceRule.Price });
                }
            }
            Func<CartLine, decimal> total = l => Round(l.SalePrice * l.Quantity);
            Func<CartLine, decimal> left = l => total(l) - lineDiscount[l] - orderDiscount[l];
            cart.Subtotal = cart.Lines.Sum(total);

            var appliedRules = new List<DiscountRule>();
            foreach (var rule in Seed.DiscountRules)
            {
                if (IsExcluded(state, rule.Uid, rule.Code)
                    || (rule.CouponCode != null && !cart.CouponCodes.Contains(rule.CouponCode, StringComparer.OrdinalIgnoreCase))
                    || ((rule.RequiresCustomer || rule.PointsCost > 0) && customer == null)
                    || cart.Subtotal < rule.MinimumSubtotal)
                    continue;

                decimal amount = 0;
                if (rule.ProductCode != null)
                {
                    foreach (var line in cart.Lines.Where(l => Same(l.ProductCode, rule.ProductCode) && left(l) > 0))
                    {
                        var off = Math.Min(left(line), Round(total(line) * rule.Percent / 100 + rule.Amount * line.Quantity));
                        lineDiscount[line] += off;
                        line.DiscountReasonCode = line.DiscountReasonCode ?? rule.Code;
                        amount += off;
                    }
                }
                else
                {
                    amount = Math.Min(cart.Lines.Sum(left), Round(cart.Subtotal * rule.Percent / 100 + rule.Amount));
                    Spread(cart.Lines.Where(l => left(l) > 0).ToList(), amount, left, orderDiscount);
                    foreach (var line in cart.Lines.Where(l => orderDiscount[l] > 0))
                        line.DiscountReasonCode = line.DiscountReasonCode ?? rule.Code;
                }
                if (amount <= 0)
                    continue;
                appliedRules.Add(rule);
                summary.AppliedDiscounts.Add(new CartDiscount { RuleUid = rule.Uid, Code = rule.Code, Name = rule.Name, Amount = amount });
                summary.AppliedPromotions.Add(new Rule { Uid = rule.Uid, Code = rule.Code, Name = rule.Name });
            }

            foreach (var line in cart.Lines)
            {
                line.Discount = line.Quantity == 0 ? 0 : Math.Round(lineDiscount[line] / line.Quantity, 3);
                line.OrderDiscount = line.Quantity == 0 ? 0 : Math.Round(orderDiscount[line] / line.Quantity, 3);
                line.NetPrice = line.SalePrice - line.Discount - line.OrderDiscount;
                line.TaxDetails = Seed.TaxRates.Select(t => new CartTaxDetail { TaxCode = t.Code, Amount = Round(left(line) * t.Percent / 100) }).ToList();
            }

            foreach (var code in cart.CouponCodes)
            {
                var rule = Seed.DiscountRules.FirstOrDefault(r => Same(r.CouponCode, code));
                var redeemed = rule != null && appliedRules.Contains(rule);
                summary.AppliedCoupons.Add(new CartCoupon
                {
                    Code = code,
                    DisplayName = rule?.Name ?? code,
                    Redeemed = redeemed,
                    Message = rule == null ? "Unknown coupon." : redeemed ? "Applied." : "The cart does not meet the coupon's conditions.",
                });
            }

            cart.Discount = cart.Lines.Sum(l => lineDiscount[l] + orderDiscount[l]);
            cart.Total = cart.Subtotal - cart.Discount;
            cart.Token = cart.Uid.ToString("N");

            if (customer != null)
            {
                summary.LoyaltyPointsAccrued = (int)Math.Floor(cart.Total * Seed.Loyalty.PointsPerUnit);
                summary.LoyaltyCurrencyAccrued = (int)Math.Floor(cart.Total * Seed.Loyalty.CurrencyPercent / 100);
                // Points used are reported as a negative number, as the POS's discount form reads them.
                summary.LoyaltyPointsUsed = -appliedRules.Sum(r => r.PointsCost);
                foreach (var award in Seed.Loyalty.CouponAwards.Where(a => a.MinimumSubtotal > 0 && cart.Total >= a.MinimumSubtotal))
                    summary.AwardedCoupons.Add(new CouponAccrual { DisplayName = award.DisplayName, Quantity = (int)Math.Floor(cart.Total / award.MinimumSubtotal) });
                if (-summary.LoyaltyPointsUsed > customer.CurrentLoyaltyPoints)
                    summary.Alerts.Add(Problem(cart.Uid, "The customer has " + customer.CurrentLoyaltyPoints + " points; the discounts need " + -summary.LoyaltyPointsUsed + "."));
            }

            return state.Calculated = new CalculatedCart { Cart = cart, LoyaltySummary = summary };
        }

        private static Alert Problem(Guid cartUid, string message)
        {
            var alert = new Alert { Uid = Guid.NewGuid(), CartUid = cartUid, Category = AlertCategory.Problem, Source = ServiceType.LoyaltyEngine };
            alert.Message.Add(message);
            return alert;
        }

        private static bool IsExcluded(CartState state, Guid uid, string code) =>
            state.Exclusions.Any(e => (e.Uid != Guid.Empty && e.Uid == uid) || (!string.IsNullOrEmpty(e.Code) && Same(e.Code, code)));

        private static bool Same(string a, string b) => a != null && b != null && string.Equals(a.Trim(), b.Trim(), StringComparison.OrdinalIgnoreCase);

        private static decimal Round(decimal value) => Math.Round(value, 2, MidpointRounding.AwayFromZero);

        /// <summary>
        /// Spreads an order discount over the lines by what is left of each, the rounding rest on
        /// the last line.
        /// </summary>
        private static void Spread(IList<CartLine> lines, decimal amount, Func<CartLine, decimal> left, Dictionary<CartLine, decimal> orderDiscount)
        {
            var lefts = lines.Select(left).ToList();
            var base_ = lefts.Sum();
            var rest = amount;
            for (int i = 0; i < lines.Count; i++)
            {
                var share = i == lines.Count - 1 ? rest : Math.Min(rest, Round(amount * lefts[i] / base_));
                orderDiscount[lines[i]] += share;
                rest -= share;
            }
        }

        public CalculatedCart GetCart(Guid uid) => FindCart(uid).Calculated ?? Recalculate(FindCart(uid));

        public CalculatedCart ClearCustomer(Guid uid)
        {
            var state = FindCart(uid);
            state.Cart.Customer = null;
            return Recalculate(state);
        }

        public CalculatedCart ChangeExclusions(Guid cartUid, List<Rule> rules, bool add)
        {
            var state = FindCart(cartUid);
            foreach (var rule in rules ?? new List<Rule>())
            {
                state.Exclusions.RemoveAll(e => (e.Uid != Guid.Empty && e.Uid == rule.Uid) || (!string.IsNullOrEmpty(e.Code) && Same(e.Code, rule.Code)));
                if (add)
                    state.Exclusions.Add(rule);
            }
            return Recalculate(state);
        }

        /// <summary>
        /// Approved unless the cart is committed or its calculation raises a problem.
        /// </summary>
        public CartApproval Approve(ApproveCartCommand command)
        {
            var state = FindCart(command.CartUid);
            var calculated = Recalculate(state);
            var approval = new CartApproval { CartUid = command.CartUid, Alerts = calculated.LoyaltySummary.Alerts.ToList() };
            if (state.Committed)
                approval.Alerts.Add(Problem(command.CartUid, "The cart is already committed."));
            approval.Approved = !approval.Alerts.Any(a => a.Category == AlertCategory.Problem);
            return approval;
        }

        /// <summary>
        /// Books the cart once: the customer gains the points and currency it earns and pays the
        /// points its discounts cost.
        /// </summary>
        public CartCommitment Commit(CommitCartCommand command)
        {
            var state = FindCart(command.CartUid);
            if (state.Committed)
                throw new ServiceException(HttpStatusCode.Conflict, "CartCommitted", "Cart " + command.CartUid + " is already committed.");
            var calculated = Recalculate(state);
            var summary = calculated.LoyaltySummary;
            if (summary.Alerts.Any(a => a.Category == AlertCategory.Problem))
                throw new ServiceException(HttpStatusCode.Conflict, "CartNotApproved", string.Join(" ", summary.Alerts.SelectMany(a => a.Message)));

            state.Cart.Payments = command.Payments ?? new List<CartPayment>();
            state.Cart.ReferenceNumber = command.CartSourceExternalId ?? state.Cart.ReferenceNumber;
            state.Committed = true;

            var commitment = new CartCommitment { Cart = state.Cart };
            var customer = state.Cart.Customer == null ? null : Seed.Customers.FirstOrDefault(c => c.Uid == state.Cart.Customer.Uid);
            if (customer != null)
            {
                commitment.LoyaltyPointsAccrued = summary.LoyaltyPointsAccrued;
                commitment.LoyaltyPointsRedeemed = summary.LoyaltyPointsUsed;
                commitment.LoyaltyCurrencyAccrued = Round(state.Cart.Total * Seed.Loyalty.CurrencyPercent / 100);
                customer.CurrentLoyaltyPoints += commitment.LoyaltyPointsAccrued + commitment.LoyaltyPointsRedeemed;
                customer.CurrentLoyaltyCurrency += commitment.LoyaltyCurrencyAccrued;
                OnBalancesChanged(customer);
                commitment.ReceiptMessage.Add("Points earned: " + commitment.LoyaltyPointsAccrued);
                if (commitment.LoyaltyPointsRedeemed != 0)
                    commitment.ReceiptMessage.Add("Points used: " + -commitment.LoyaltyPointsRedeemed);
                commitment.ReceiptMessage.Add("Points balance: " + customer.CurrentLoyaltyPoints);
            }
            foreach (var line in Seed.Loyalty.ReceiptMessage)
                commitment.ReceiptMessage.Add(line);
            return commitment;
        }

        // What the POS snippet pages do.

        public CalculatedCart AttachCustomer(Guid cartUid, Customer sent)
        {
            var state = CartOrNew(cartUid);
            var customer = ResolveCustomer(sent);
            if (customer == sent)
                throw NotFound("Customer " + (sent.Code ?? sent.Uid.ToString()));
            state.Cart.Customer = customer;
            return Recalculate(state);
        }

        public CalculatedCart AddCoupon(Guid cartUid, string code)
        {
            CartOrNew(cartUid);
            return AddCoupons(new AddCouponsCommand { CartUid = cartUid, CouponCodes = { code } });
        }

        public CalculatedCart AddCoupons(AddCouponsCommand command)
        {
            var state = FindCart(command.CartUid);
            foreach (var code in command.CouponCodes ?? new List<string>())
                if (!state.Cart.CouponCodes.Contains(code, StringComparer.OrdinalIgnoreCase))
                    state.Cart.CouponCodes.Add(code);
            return Recalculate(state);
        }

        public CalculatedCart AddShipment(Guid cartUid, CartShipment shipment)
        {
            var state = CartOrNew(cartUid);
            state.Cart.Shipments.Add(shipment);
            return Recalculate(state);
        }
    }
}
