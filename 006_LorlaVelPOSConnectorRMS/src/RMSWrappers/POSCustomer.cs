/*
 * Wraps a register customer object, reading its id and account number by name and forwarding
 * LoadShipToAddress to the register; FromRMSObject returns null for a null object.
 */
namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSCustomer : POSWrapper
    {
        #region Public Methods
        public static POSCustomer FromRMSObject(object customer)
        {
            if (customer == null)
            {
                return null;
            }
            return new POSCustomer(customer);
        }
        #endregion

        #region Private Methods
        private POSCustomer(object customer)
            : base(customer)
        {
        }
        #endregion

        #region Public Properties
        public int Id
        {
            get
            {
                return (int)GetProperty("ID");
            }
        }
        public string AccountNumber
        {
            get
            {
                return (string)GetProperty("AccountNumber");
            }
        }

        #endregion

        #region Public Methods
        /// <summary>
        /// Passes the id straight to the register's LoadShipToAddress method and discards any
        /// return value, so a failure there reaches the caller only if the call throws.
        /// </summary>
        public void LoadShipToAddress(int id)
        {
            InvokeMethod("LoadShipToAddress", id);
        }
        #endregion
    }
}
