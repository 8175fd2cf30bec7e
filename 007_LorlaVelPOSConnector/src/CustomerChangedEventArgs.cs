/*
 * Event argument that carries one Customer, set in the constructor and exposed read-only to
 * handlers.
 */
using System;

using LorlaVel.VSFramework.OrderProcessing;


namespace LorlaVel.POSConnector.Core
{
    public class CustomerChangedEventArgs : EventArgs
    {
        Customer _customer;

        public CustomerChangedEventArgs(Customer customer)
        {
            _customer = customer;
        }

        public Customer Customer
        {
            get { return _customer; }
        }        
    }
}
