/*
 * Wraps a register sales rep, reading its number, name and id by name.
 * POSTransactionEntry.SalesRep builds this wrapper and treats an Id of 0 as no rep, and its setter
 * sends Id and Number back to the register.
 */
namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSSalesRep : POSWrapper
    {
        #region Public Methods
        public static POSSalesRep FromRMSObject(object salesRep)
        {
            if (salesRep == null)
            {
                return null;
            }
            return new POSSalesRep(salesRep);
        }
        #endregion

        #region Private Methods
        private POSSalesRep(object salesRep)
            : base(salesRep)
        {

        }
        #endregion


        #region Public Properties
        public string Number
        {
            get
            {
                return (string)GetProperty("Number");
            }
        }
        public string Name
        {
            get
            {
                return (string)GetProperty("Name");
            }
        }
        public int Id
        {
            get
            {
                return (int)GetProperty("ID");
            }
        }

        #endregion



        #region Public Enumerations
        /// <summary>
        /// Has the same names and values as POSReasonCode.ReasonCodeType but is a separate type, so
        /// converting between the two needs a cast through int.
        /// </summary>
        public enum ReasonCodeType
        {
            ReturnToMain = 0,
            ReturnToOffline = 1,
            InventoryMainManualAdjust = 2,
            InventoryTransferMainToOffLineManual = 3,
            CustomerDiscount = 4,
            NoSale = 5,
            TaxChange = 6,
            AccountAdjustment = 7,
            Drop = 8,
            Payout = 9,
        }
        #endregion
    }
}
