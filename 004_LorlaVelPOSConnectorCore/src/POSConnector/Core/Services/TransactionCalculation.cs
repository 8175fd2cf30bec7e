/*
 * Small result holders that pair a transaction, an order or any value of type T with a problem
 * list, plus holders for store locations and visit types. Every property has a private setter and
 * is assigned only in its constructor. Lists are stored by reference, not copied, so later changes
 * to a passed list show through the holder.
 */
using LorlaVel.VSFramework.OrderProcessing;
using System.Collections.Generic;
namespace POSConnector.Core.Services
{
    public class TransactionCalculation
    {
        public Transaction Transaction { get; private set; }
        public OrderInfo Info { get; private set; }
        public List<ProblemReport> Problems { get; private set; }

        public TransactionCalculation(Transaction transaction, OrderInfo info, List<ProblemReport> problems)
        {
            Transaction = transaction;
            Info = info;
            Problems = problems;
        }
    }

    public class OrderCalculation
    {
        public Order Order { get; private set; }
        public OrderInfo Info { get; private set; }
        public List<ProblemReport> Problems { get; private set; }

        public OrderCalculation(Order order, OrderInfo info, List<ProblemReport> problems)
        {
            Order = order;
            Info = info;
            Problems = problems;
        }
    }

    public class StoreLocations
    {
        public int ShippingLocationId { get; private set; }
        public int PickupLocationId { get; private set; }
        public IList<Location> Locations { get; private set; }

        /// <summary>
        /// Arguments are stored without null checks, and nothing checks that either id appears in
        /// the locations list.
        /// </summary>
        public StoreLocations(IList<Location> locations, int shippingLocationId, int pickupLocationId)
        {
            Locations = locations;
            ShippingLocationId = shippingLocationId;
            PickupLocationId = pickupLocationId;
        }
    }

    public class ValueOrProblems<T>
    {
        public T Value { get; private set; }
        public List<ProblemReport> Problems { get; private set; }

        /// <summary>
        /// Nothing ties Value to Problems, so both can be set at once and the caller decides from
        /// their contents which applies.
        /// </summary>
        public ValueOrProblems(T value, List<ProblemReport> problems)
        {
            Value = value;
            Problems = problems;
        }
    }

    public class VisitTypes
    {
        public IList<VisitType> Types { get; private set; }
        public string DefaultTypeCode { get; private set; }

        /// <summary>
        /// The default code is not checked against the codes in the types list.
        /// </summary>
        public VisitTypes(IList<VisitType> types, string defaultTypeCode)
        {
            Types = types;
            DefaultTypeCode = defaultTypeCode;
        }
    }

}
