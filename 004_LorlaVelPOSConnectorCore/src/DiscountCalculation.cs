/*
 * Bundles an order, its transaction and the order info into one object whose three properties are
 * set once by the constructor and only read afterwards.
 */
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
    public class DiscountCalculation
    {
        public Order Order { get; private set; }
        public Transaction Transaction { get; private set; }
        public OrderInfo Info { get; private set; }

        public DiscountCalculation(Order order, Transaction transaction, OrderInfo info)
        {
            Order = order;
            Transaction = transaction;
            Info = info;
        }
    }

}
