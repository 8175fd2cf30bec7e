/*
 * Exception thrown by POSTransactionEntry when the register rejects a Taxable or QuantityPurchased
 * change; its three constructors pass straight through to Exception.
 */
using System;

namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class PermissionException : Exception
    {
        #region Constructors
        public PermissionException()
            : base()
        {

        }
        public PermissionException(string message)
            : base(message)
        {

        }
        public PermissionException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
        #endregion

        #region Public Enumerations
        /// <summary>
        /// Another copy of the reason-code kinds with the same values as
        /// POSReasonCode.ReasonCodeType; as a separate type, converting to or from it needs a cast
        /// through int.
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
