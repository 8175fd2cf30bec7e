// Stand-in for the hosted order-processing service (see README): coupons, discounts and their calculation,
// visits, orders and pickups, transactions and returns, loyalty tender, gift cards, shipping prices.
using System;
using System.Collections.Generic;
using System.Linq;
using LorlaVel.VSFramework.OrderProcessing;
using OP = LorlaVel.VSFramework.OrderProcessing;

namespace LoyaltyService
{
    public partial class OrderProcessingStandIn
    {
        // ---- coupons and discounts ----

        private static bool IsCurrent(Coupon coupon) =>
            coupon.Active && (coupon.StartDate == default(DateTime) || coupon.StartDate <= DateTime.Now) && (coupon.EndDate == default(DateTime) || DateTime.Now <= coupon.EndDate);

        public List<Coupon> GetAllActiveCouponsByChannel(string clientKey, Order.Channels channels, Coupon.Entities associatedEntities) =>
            Do(clientKey, d => CopyAll(Data.Coupons.Where(c => IsCurrent(c) && (c.Channels & channels) != 0)));

        public List<CustomerCoupon> GetCouponsByCustomerUid(string clientKey, Guid customerUid, Coupon.Entities associatedEntities) => Do(clientKey, d =>
        {
            var customerId = FindCustomer(customerUid)?.Id ?? -1;
            return Data.CustomerCoupons.Where(c => c.CustomerId == customerId).Select(c =>
            {
                var copy = Copy(c);
                copy.Coupon = Copy(Data.Coupons.FirstOrDefault(k => k.Id == c.Coupon?.Id) ?? c.Coupon);
                return copy;
            }).ToList();
        });

        public Coupon LoadCouponFromBusinessKey(string clientKey, string couponCode, Coupon.Entities associatedEntities) =>
            Do(clientKey, d => Copy(Data.Coupons.FirstOrDefault(c => string.Equals(c.Code, couponCode, StringComparison.OrdinalIgnoreCase))));

        public bool RedeemCoupon(string clientKey, int id, int customerId, int quantity) => Do(clientKey, d =>
        {
            var coupon = Data.Coupons.FirstOrDefault(c => c.Id == id);
            if (coupon == null || !IsCurrent(coupon)) return false;
            coupon.TimesRedeemed += quantity;
            return true;
        });

        public bool MarkCustomerCouponUsed(string clientKey, int id) => Do(clientKey, d =>
        {
            var coupon = Data.CustomerCoupons.FirstOrDefault(c => c.Id == id);
            if (coupon == null || coupon.Used.HasValue) return false;
            coupon.Used = DateTime.Now;
            return true;
        });

        private OP.DiscountRule RuleWith(OP.DiscountRule rule, OP.DiscountRule.Entities entities)
        {
            var copy = Copy(rule);
            if ((entities & OP.DiscountRule.Entities.DiscountReason) == 0) copy.Reason = null;
            return copy;
        }

        public List<OP.DiscountRule> GetStoreDiscountRulesByCustomerUid(string clientKey, Guid customerUid, Order.Channels channelFilter, OP.DiscountRule.Entities associatedEntities) =>
            Do(clientKey, d => Data.DiscountRules.Where(r => channelFilter == Order.Channels.None || (r.Channels & channelFilter) != 0)
                .Select(r => RuleWith(r, associatedEntities)).ToList());

        public bool RedeemDiscount(string clientKey, int id, int customerId, int quantity) => Do(clientKey, d =>
        {
            var rule = Data.DiscountRules.FirstOrDefault(r => r.Id == id);
            if (rule == null) return false;
            rule.TimesRedeemed += quantity;
            return true;
        });

        /// <summary>The customer for the account info and the point-of-sale discounts that an amount of this size earns.</summary>
        public CustomerDiscounts FindSuggestedDiscountsByAccountInfo(string clientKey, string accountInfo, decimal amount, decimal quantity, Customer.Entities associatedEntities) => Do(clientKey, d =>
        {
            var customer = FindCustomer(accountInfo);
            if (customer == null) return null;
            return new CustomerDiscounts
            {
                Customer = CustomerWith(customer, associatedEntities),
                Discounts = Data.DiscountRules.Where(r => (r.Channels & Order.Channels.POS) != 0 && !IsCouponRule(r) && (r.Type != "Amount" || r.Amount <= amount))
                    .Select(r => RuleWith(r, OP.DiscountRule.Entities.None)).ToList()
            };
        });

        private bool IsCouponRule(OP.DiscountRule rule) => Data.Coupons.Any(c => string.Equals(c.Code, rule.Code, StringComparison.OrdinalIgnoreCase));

        /// <summary>
        /// The discount the rules give a subtotal: every rule that needs no coupon, and those whose code is one of the
        /// coupons sent, unless excluded. A rule of Type "Percent" takes Amount percent off, any other Amount off.
        /// Unknown or expired coupons are reported.
        /// </summary>
        private decimal Discount(decimal subtotal, List<string> coupons, List<int> excludedDiscountIds, Order.Channels channel, List<ProblemReport> problems)
        {
            foreach (var code in coupons ?? new List<string>())
            {
                var coupon = Data.Coupons.FirstOrDefault(c => string.Equals(c.Code, code, StringComparison.OrdinalIgnoreCase));
                if (coupon == null || !IsCurrent(coupon))
                    problems.Add(Problem("coupons", "Coupon " + code + " is not valid."));
            }
            decimal discount = 0;
            foreach (var rule in Data.DiscountRules)
            {
                if (excludedDiscountIds != null && excludedDiscountIds.Contains(rule.Id)) continue;
                if ((rule.Channels & channel) == 0) continue;
                if (IsCouponRule(rule))
                {
                    var coupon = Data.Coupons.First(c => string.Equals(c.Code, rule.Code, StringComparison.OrdinalIgnoreCase));
                    if (!IsCurrent(coupon) || coupons == null || !coupons.Any(c => string.Equals(c, rule.Code, StringComparison.OrdinalIgnoreCase))) continue;
                }
                discount += rule.Type == "Percent" ? Math.Round(subtotal * rule.Amount / 100m, 2) : rule.Amount;
            }
            return Math.Min(discount, subtotal);
        }

        /// <summary>Spreads an order-level discount over the lines in proportion to their amounts.</summary>
        private static void Spread(decimal discount, decimal subtotal, IList<decimal> amounts, Action<int, decimal> set)
        {
            decimal left = discount;
            for (int i = 0; i < amounts.Count; i++)
            {
                var share = i == amounts.Count - 1 ? left : (subtotal == 0 ? 0 : Math.Round(discount * amounts[i] / subtotal, 2));
                set(i, share);
                left -= share;
            }
        }

        public Order CalculateOrder(string clientKey, Order order, List<string> coupons, List<int> excludedDiscountIds, int? options, out OrderInfo info, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            OrderInfo result = null;
            var calculated = Do(clientKey, d =>
            {
                var copy = Copy(order) ?? new Order();
                var lines = copy.Lines ?? new List<OrderLine>();
                var amounts = lines.Select(l => l.Price * l.Quantity).ToList();
                var subtotal = amounts.Sum();
                var discount = Discount(subtotal, coupons, excludedDiscountIds, Order.Channels.Web | Order.Channels.DeliveryMethod | Order.Channels.POS, reports);
                Spread(discount, subtotal, amounts, (i, share) => lines[i].Discount = share);
                result = new OrderInfo { Subtotal = subtotal, Discount = discount, Total = subtotal - discount };
                return copy;
            });
            info = result;
            problems = reports;
            return calculated;
        }

        public Transaction CalculateTransactionDiscounts(string clientKey, Transaction transaction, List<string> coupons, List<int> excludedDiscountIds, out OrderInfo info, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            OrderInfo result = null;
            var calculated = Do(clientKey, d =>
            {
                var copy = Copy(transaction) ?? new Transaction();
                var lines = copy.TransactionLines ?? new List<TransactionLine>();
                var amounts = lines.Select(l => l.Price * l.Quantity).ToList();
                var subtotal = amounts.Sum();
                var discount = Discount(subtotal, coupons, excludedDiscountIds, Order.Channels.POS, reports);
                Spread(discount, subtotal, amounts, (i, share) => lines[i].TransactionDiscount = share);
                result = new OrderInfo { Subtotal = subtotal, Discount = discount, Total = subtotal - discount };
                return copy;
            });
            info = result;
            problems = reports;
            return calculated;
        }

        public List<FrequentBuyerProgramBalance> GetFrequentBuyerProgramBalances(string clientKey, int customerId) =>
            Do(clientKey, d => Data.ProgramBalances.Where(b => b.CustomerId == customerId).Select(ProgramBalance).ToList());

        public List<FrequentBuyerProgramBalance> GetFrequentBuyerProgramBalancesByCustomerUid(string clientKey, Guid customerUid) =>
            Do(clientKey, d => Data.ProgramBalances.Where(b => b.CustomerId == (FindCustomer(customerUid)?.Id ?? -1)).Select(ProgramBalance).ToList());

        private static FrequentBuyerProgramBalance ProgramBalance(OrderProcessingProgramBalance b) => new FrequentBuyerProgramBalance
        {
            Id = b.Id, Code = b.Code, Name = b.Name, Quantity = b.Quantity, RuleUid = b.RuleUid, RuleCode = b.RuleCode, RuleName = b.RuleName
        };

        public List<FrequentBuyerProductBalance> GetFrequentBuyerProductBalances(string clientKey, int customerId, int programId) => Do(clientKey, d =>
            Data.ProductBalances.Where(b => b.CustomerId == customerId && b.ProgramId == programId).Select(b => new FrequentBuyerProductBalance
            {
                ProductUid = b.ProductUid, ProductCode = b.ProductCode, ProductName = b.ProductName, Quantity = b.Quantity
            }).ToList());

        /// <summary>For each code with a limit: the limit and how much of it the customer's transactions have bought.</summary>
        public List<QuantityLimit> GetCustomerQuantityLimits(string clientKey, int customerId, List<string> codesList) => Do(clientKey, d =>
            (codesList ?? new List<string>()).Select(code => new { code, limit = Data.QuantityLimits.FirstOrDefault(l => string.Equals(l.Code, code, StringComparison.OrdinalIgnoreCase)) })
                .Where(x => x.limit != null)
                .Select(x => new QuantityLimit
                {
                    Code = x.code,
                    Limit = x.limit.Limit,
                    Purchased = _state.Transactions.Where(t => t.CustomerId == customerId).SelectMany(t => t.TransactionLines ?? new List<TransactionLine>())
                        .Where(l => string.Equals(l.LookupCode, x.code, StringComparison.OrdinalIgnoreCase)).Sum(l => l.Quantity)
                }).ToList());

        // ---- visits ----

        public List<VisitType> GetActiveVisitTypes(string clientKey, VisitType.Entities associatedEntities, CustomerSignupPoints signupPoints, out string defaultTypeCode)
        {
            defaultTypeCode = Data.DefaultVisitTypeCode;
            return Do(clientKey, d => CopyAll(Data.VisitTypes.Where(v => v.Active)));
        }

        public VisitTransaction RecordVisitTransactionByAccountInfo(string clientKey, string accountInfo, string visitTypeCode, CustomerSignupPoints signupSource, string externalId,
            string externalUser, int quantity, Customer.Entities associatedEntities, out Customer customer, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            Customer found = null;
            var visit = Do(clientKey, device =>
            {
                var who = FindCustomer(accountInfo);
                var type = Data.VisitTypes.FirstOrDefault(v => v.Active && string.Equals(v.Code, visitTypeCode, StringComparison.OrdinalIgnoreCase));
                if (who == null)
                    reports.Add(Problem("accountInfo", "No customer has account " + accountInfo + "."));
                if (type == null)
                    reports.Add(Problem("visitTypeCode", "Visit type " + visitTypeCode + " is not active."));
                if (quantity <= 0)
                    reports.Add(Problem("quantity", "The quantity must be positive."));
                if (reports.Count > 0) return null;
                var stored = new VisitTransaction
                {
                    Id = _state.NextId(), CustomerId = who.Id, Created = DateTime.Now, ExternalId = externalId, ExternalUser = externalUser,
                    Quantity = quantity, VisitType = Copy(type), Device = Copy(device)
                };
                _state.VisitTransactions.Add(stored);
                found = CustomerWith(who, associatedEntities);
                return Copy(stored);
            });
            customer = found;
            problems = reports;
            return visit;
        }

        private VisitTransaction VisitWith(VisitTransaction visit, VisitTransaction.Entities entities)
        {
            var copy = Copy(visit);
            if ((entities & VisitTransaction.Entities.VisitType) == 0) copy.VisitType = null;
            if ((entities & VisitTransaction.Entities.Store) == 0 && copy.Device != null) copy.Device.Store = null;
            return copy;
        }

        public List<VisitTransaction> GetVisitTransactionsByCustomer(string clientKey, int customerId, VisitTransaction.Entities associatedEntities) =>
            Do(clientKey, d => _state.VisitTransactions.Where(v => v.CustomerId == customerId).Select(v => VisitWith(v, associatedEntities)).ToList());

        public List<VisitTransaction> GetVisitTransactionsByCustomerUid(string clientKey, Guid customerUid, VisitTransaction.Entities associatedEntities) =>
            Do(clientKey, d => _state.VisitTransactions.Where(v => v.CustomerId == (FindCustomer(customerUid)?.Id ?? -1)).Select(v => VisitWith(v, associatedEntities)).ToList());

        // ---- orders and pickups ----

        private Order OrderWith(Order order, Order.Entities entities)
        {
            if (order == null) return null;
            var copy = Copy(order);
            if ((entities & Order.Entities.Lines) == 0) copy.Lines = null;
            if ((entities & Order.Entities.Packages) == 0) copy.Packages = null;
            if ((entities & Order.Entities.Payments) == 0) copy.Payments = null;
            if ((entities & Order.Entities.ShippingAddress) == 0) copy.ShippingAddress = null;
            return copy;
        }

        public Order SubmitOrderWithInfo(string clientKey, Order order, OrderInfo info, bool queueExceptions, bool createNeededEntities, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                if (order == null || FindCustomer(order.CustomerId) == null)
                    reports.Add(Problem("CustomerId", "An order needs a known customer."));
                else if (order.Lines == null || order.Lines.Count == 0)
                    reports.Add(Problem("Lines", "An order needs lines."));
                if (reports.Count > 0) return null;
                var stored = Copy(order);
                stored.Id = _state.NextId();
                stored.Status = OrderStatus.Confirmed;
                if (string.IsNullOrEmpty(stored.Title)) stored.Title = "Order " + stored.Id;
                foreach (var line in stored.Lines) line.Id = _state.NextId();
                foreach (var package in stored.Packages ?? new List<OrderPackage>())
                {
                    package.Id = _state.NextId();
                    package.Status = PackageStatus.Open;
                    package.PickedUp = false;
                }
                _state.Orders.Add(stored);
                return OrderWith(stored, Order.Entities.Lines | Order.Entities.Packages | Order.Entities.Payments | Order.Entities.ShippingAddress);
            });
        }

        public Order LoadOrder(string clientKey, int orderId, Order.Entities entities) => Do(clientKey, d => OrderWith(_state.Orders.FirstOrDefault(o => o.Id == orderId), entities));

        /// <summary>Processing packs a confirmed order's packages.</summary>
        public bool ProcessOrder(string clientKey, int id, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                var order = _state.Orders.FirstOrDefault(o => o.Id == id);
                if (order == null)
                    reports.Add(Problem("id", "Order " + id + " was not found."));
                else if (order.Status != OrderStatus.Confirmed)
                    reports.Add(Problem("Status", "Order " + id + " is " + order.Status + ", not Confirmed."));
                if (reports.Count > 0) return false;
                order.Status = OrderStatus.Processed;
                foreach (var package in order.Packages ?? new List<OrderPackage>())
                    package.Status = PackageStatus.Packed;
                return true;
            });
        }

        public bool CancelOrder(string clientKey, int orderId, string reasonCode) => Do(clientKey, d =>
        {
            var order = _state.Orders.FirstOrDefault(o => o.Id == orderId);
            if (order == null || order.Status == OrderStatus.Completed || order.Status == OrderStatus.Cancelled) return false;
            order.Status = OrderStatus.Cancelled;
            order.Comment = string.IsNullOrEmpty(reasonCode) ? order.Comment : reasonCode;
            return true;
        });

        private static bool IsPickup(Order order) =>
            order.Status != OrderStatus.Cancelled && (order.Packages ?? new List<OrderPackage>()).Any(p => p.Type == OrderPackage.PackageType.Pickup);

        public List<Order> GetPickupOrdersByCustomer(string clientKey, int customerId, Order.Entities associatedEntities) =>
            Do(clientKey, d => _state.Orders.Where(o => o.CustomerId == customerId && IsPickup(o)).Select(o => OrderWith(o, associatedEntities)).ToList());

        public List<Order> GetPickupOrdersByCustomerUid(string clientKey, Guid customerUid, Order.Entities associatedEntities) =>
            Do(clientKey, d => _state.Orders.Where(o => o.CustomerId == (FindCustomer(customerUid)?.Id ?? -1) && IsPickup(o)).Select(o => OrderWith(o, associatedEntities)).ToList());

        /// <summary>Marks the packages picked up; an order whose packages are all picked up is completed.</summary>
        public void PickupPackage(string clientKey, int orderId, List<int> packageIdList, DateTime pickupDate, string comment, int locationId) => Do(clientKey, d =>
        {
            var order = _state.Orders.FirstOrDefault(o => o.Id == orderId) ?? throw new System.ServiceModel.FaultException("Order " + orderId + " was not found.");
            foreach (var package in (order.Packages ?? new List<OrderPackage>()).Where(p => packageIdList != null && packageIdList.Contains(p.Id)))
            {
                package.PickedUp = true;
                package.Status = PackageStatus.PickedUp;
                package.PickupComment = comment;
                package.LocationId = locationId;
            }
            if ((order.Packages ?? new List<OrderPackage>()).All(p => p.PickedUp == true))
                order.Status = OrderStatus.Completed;
        });

        // ---- transactions and returns ----

        public Transaction SubmitTransactionWithBalances(string clientKey, Transaction transaction, List<LoyaltyBalance> loyaltyBalances, bool localCustomer, bool queueExceptions,
            bool createNeededEntities, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, device =>
            {
                if (transaction == null)
                {
                    reports.Add(Problem("transaction", "No transaction was sent."));
                    return null;
                }
                var stored = Copy(transaction);
                var customer = stored.CustomerId != 0 ? FindCustomer(stored.CustomerId) : FindCustomer(stored.CustomerUid);
                if (customer == null && !localCustomer && (stored.CustomerId != 0 || stored.CustomerUid != Guid.Empty))
                    reports.Add(Problem("CustomerId", "The transaction's customer was not found."));
                if (reports.Count > 0) return null;
                stored.Id = _state.NextId();
                _state.Identify(stored);
                stored.Created = stored.Created ?? DateTime.Now;
                stored.StoreId = stored.StoreId != 0 ? stored.StoreId : device.StoreId;
                stored.Store = null;
                if (customer != null)
                {
                    stored.CustomerId = customer.Id;
                    stored.CustomerUid = customer.Uid;
                    stored.AccountNumber = customer.AccountNumber;
                    customer.TotalTransactions++;
                    customer.TotalSales += (stored.TransactionLines ?? new List<TransactionLine>()).Sum(l => l.Price * l.Quantity - l.Discount - l.TransactionDiscount);
                    customer.LastPurchase = stored.Created.Value;
                    // The balances the POS reports become the customer's loyalty balances.
                    if (loyaltyBalances != null && loyaltyBalances.Count > 0)
                        customer.LoyaltyPoints = loyaltyBalances.Sum(b => b.Balance);
                }
                _state.Transactions.Add(stored);
                return TransactionWith(stored, Transaction.Entities.TransactionLine | Transaction.Entities.TransactionPayment);
            });
        }

        private Transaction TransactionWith(Transaction transaction, Transaction.Entities entities)
        {
            var copy = Copy(transaction);
            if ((entities & Transaction.Entities.TransactionLine) == 0) copy.TransactionLines = null;
            if ((entities & Transaction.Entities.TransactionPayment) == 0) copy.TransactionPayments = null;
            if ((entities & Transaction.Entities.Store) != 0) copy.Store = Copy(Data.Stores.FirstOrDefault(s => s.Id == transaction.StoreId));
            return copy;
        }

        public List<Transaction> GetAllTransactionsByCustomer(string clientKey, int customerId, Transaction.Entities associatedEntities) =>
            Do(clientKey, d => _state.Transactions.Where(t => t.CustomerId == customerId).Select(t => TransactionWith(t, associatedEntities)).ToList());

        public List<Transaction> GetAllTransactionsByCustomerUid(string clientKey, Guid customerUid, Transaction.Entities associatedEntities) =>
            Do(clientKey, d => _state.Transactions.Where(t => t.CustomerUid == customerUid && customerUid != Guid.Empty).Select(t => TransactionWith(t, associatedEntities)).ToList());

        /// <summary>A transaction of the store, found by its external key (its number there), as a return to take back.</summary>
        public TransactionReturn GetTransactionReturnFromExternalKey(string clientKey, int storeId, string externalId) => Do(clientKey, d =>
        {
            var transaction = _state.Transactions.FirstOrDefault(t => t.StoreId == storeId && string.Equals(t.ExternalKey, externalId, StringComparison.OrdinalIgnoreCase));
            if (transaction == null) return null;
            return new TransactionReturn
            {
                Uid = transaction.Uid,
                Customer = CustomerWith(FindCustomer(transaction.CustomerId), Customer.Entities.None),
                TransactionLines = CopyAll(transaction.TransactionLines ?? new List<TransactionLine>()),
                TransactionPayments = CopyAll(transaction.TransactionPayments ?? new List<TransactionPayment>())
            };
        });

        // ---- loyalty tender ----

        private bool Capture(Customer customer, decimal amount, List<ProblemReport> reports)
        {
            if (customer == null)
                reports.Add(Problem("customerId", "The customer was not found."));
            else if (amount <= 0)
                reports.Add(Problem("amount", "The amount must be positive."));
            else if (customer.LoyaltyDollars < amount)
                reports.Add(Problem("amount", "The customer has " + customer.LoyaltyDollars.ToString("0.00") + " to spend, less than " + amount.ToString("0.00") + "."));
            if (reports.Count > 0) return false;
            customer.LoyaltyDollars -= amount;
            return true;
        }

        private bool Credit(Customer customer, decimal amount, List<ProblemReport> reports)
        {
            if (customer == null)
                reports.Add(Problem("customerId", "The customer was not found."));
            else if (amount <= 0)
                reports.Add(Problem("amount", "The amount must be positive."));
            if (reports.Count > 0) return false;
            customer.LoyaltyDollars += amount;
            return true;
        }

        public bool LoyaltyTenderCapture(string clientKey, int customerId, decimal amount, int order, int balance, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d => Capture(FindCustomer(customerId), amount, reports));
        }

        public bool LoyaltyTenderCaptureByUid(string clientKey, Guid customerUid, decimal amount, int order, int balance, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d => Capture(FindCustomer(customerUid), amount, reports));
        }

        public bool LoyaltyTenderCredit(string clientKey, int customerId, decimal amount, int order, int balance, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d => Credit(FindCustomer(customerId), amount, reports));
        }

        public bool LoyaltyTenderCreditByUid(string clientKey, Guid customerUid, decimal amount, int order, int balance, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d => Credit(FindCustomer(customerUid), amount, reports));
        }

        // ---- gift cards ----

        private OrderProcessingGiftCard Card(string cardNumber) =>
            Data.GiftCards.FirstOrDefault(c => string.Equals(c.CardNumber, cardNumber?.Trim(), StringComparison.OrdinalIgnoreCase));

        public decimal GiftCardBalance(string clientKey, string cardNumber, bool swiped, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            problems = reports;
            return Do(clientKey, d =>
            {
                var card = Card(cardNumber);
                if (card == null || !card.Active)
                {
                    reports.Add(Problem("cardNumber", "Gift card " + cardNumber + " is not active."));
                    return 0m;
                }
                return card.Balance;
            });
        }

        /// <summary>Activates a new card (one the service doesn't know yet, or an inactive one) with the amount.</summary>
        public bool GiftCardActivate(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            decimal left = 0;
            var done = Do(clientKey, d =>
            {
                var card = Card(cardNumber);
                if (string.IsNullOrWhiteSpace(cardNumber))
                    reports.Add(Problem("cardNumber", "No card number was sent."));
                else if (card != null && card.Active)
                    reports.Add(Problem("cardNumber", "Gift card " + cardNumber + " is already active."));
                else if (amount <= 0)
                    reports.Add(Problem("amount", "The amount must be positive."));
                if (reports.Count > 0) return false;
                if (card == null) Data.GiftCards.Add(card = new OrderProcessingGiftCard { CardNumber = cardNumber.Trim() });
                card.Active = true;
                card.Balance = amount;
                left = card.Balance;
                return true;
            });
            balance = left;
            problems = reports;
            return done;
        }

        public bool GiftCardCharge(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            decimal left = 0;
            var done = Do(clientKey, d =>
            {
                var card = Card(cardNumber);
                if (card == null || !card.Active)
                    reports.Add(Problem("cardNumber", "Gift card " + cardNumber + " is not active."));
                else if (amount <= 0 || card.Balance < amount)
                    reports.Add(Problem("amount", "Gift card " + cardNumber + " holds " + card.Balance.ToString("0.00") + ", not " + amount.ToString("0.00") + "."));
                if (reports.Count > 0)
                {
                    left = card?.Balance ?? 0;
                    return false;
                }
                card.Balance -= amount;
                left = card.Balance;
                return true;
            });
            balance = left;
            problems = reports;
            return done;
        }

        public bool GiftCardCredit(string clientKey, int customerId, string cardNumber, bool swiped, int orderId, decimal amount, out decimal balance, out List<ProblemReport> problems)
        {
            var reports = new List<ProblemReport>();
            decimal left = 0;
            var done = Do(clientKey, d =>
            {
                var card = Card(cardNumber);
                if (card == null || !card.Active)
                    reports.Add(Problem("cardNumber", "Gift card " + cardNumber + " is not active."));
                else if (amount <= 0)
                    reports.Add(Problem("amount", "The amount must be positive."));
                if (reports.Count > 0) return false;
                card.Balance += amount;
                left = card.Balance;
                return true;
            });
            balance = left;
            problems = reports;
            return done;
        }

        // ---- shipping ----

        /// <summary>Per package: every shipping service's price, its base charge plus a charge per unit of the lines.</summary>
        public List<ShippingOptions> GetShippingPricesByLocation(string clientKey, int customerId, List<OrderPackage> packages, List<OrderLine> lines, bool webOrder, bool shipToLocation) => Do(clientKey, d =>
        {
            var units = (lines ?? new List<OrderLine>()).Sum(l => l.Quantity);
            return (packages ?? new List<OrderPackage>()).Select(p => new ShippingOptions
            {
                LocationId = p.LocationId,
                Prices = Data.ShippingServices.Select(s => new ShippingPrice
                {
                    ShippingService = new ShippingService { Name = s.Name, ShippingCarrier = new ShippingCarrier { Name = s.ShippingCarrier } },
                    ShippingCharge = s.BaseCharge + s.ChargePerUnit * units
                }).ToList()
            }).ToList();
        });
    }
}
