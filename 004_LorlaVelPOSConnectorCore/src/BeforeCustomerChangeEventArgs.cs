/*
 * Event data that carries an account number plus the Cancel flag inherited from CancelEventArgs,
 * which a handler can set to ask the raiser to stop.
 */
using System.ComponentModel;

namespace LorlaVel.POSConnector.Core
{
    public class BeforeCustomerChangeEventArgs : CancelEventArgs
    {
        public string AccountNumber { get; private set; }

        public BeforeCustomerChangeEventArgs(string accountNumber) : base()
        {
            AccountNumber = accountNumber;
        }
    }
}
