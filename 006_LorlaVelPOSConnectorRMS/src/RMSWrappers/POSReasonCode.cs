/*
 * Wraps a register reason code, reading its code, description, id, key and kind by name.
 * POSTransactionEntry looks these up from the session by code and assigns them as discount,
 * tax-change or return reasons, passing the underlying object back to the register.
 */
namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSReasonCode : POSWrapper
    {
        #region Public Methods
        public static POSReasonCode FromRMSObject(object reasonCode)
        {
            if (reasonCode == null)
            {
                return null;
            }
            return new POSReasonCode(reasonCode);
        }
        #endregion

        #region Private Methods
        private POSReasonCode(object reasonCode)
            : base(reasonCode)
        {

        }
        #endregion

        #region Public Properties

        public string Code
        {
            get
            {
                return (string)GetProperty("Code");
            }
        }

        public string Description
        {
            get
            {
                return (string)GetProperty("Description");
            }
        }

        public int Id
        {
            get
            {
                return (int)GetProperty("ID");
            }
        }

        public string Key
        {
            get
            {
                return (string)GetProperty("Key");
            }
        }
        public ReasonCodeType CodeType
        {
            get
            {
                // The register value is unboxed straight to the enum: a number outside 0 to 9
                // yields an unnamed value, and a value that is not a boxed int throws
                // InvalidCastException.
                return (ReasonCodeType)GetProperty("ReasonCodeType");
            }
        }
        #endregion

        #region Public Enumerations
        /// <summary>
        /// Explicit values 0 to 9 that follow the register's numbering.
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
