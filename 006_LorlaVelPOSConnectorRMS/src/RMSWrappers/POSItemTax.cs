/*
 * Wraps a register item-tax object, exposing its id, key, code and description by name, and holds
 * two enums that follow the register's numbering for recall and transaction types.
 * POSTransactionEntry.ItemTax builds a new instance of this wrapper on each read and passes its
 * underlying object back when the tax is set.
 */
using System;

namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSItemTax : POSWrapper
    {
        #region Public Methods
        public static POSItemTax FromRMSObject(object itemTax)
        {
            if (itemTax == null)
            {
                return null;
            }
            return new POSItemTax(itemTax);
        }
        #endregion

        #region Private Methods
        private POSItemTax(object itemTax)
            : base(itemTax)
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
        public string Key
        {
            get
            {
                return (string)GetProperty("Key");
            }
        }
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
        #endregion

        #region Public Enumerations
        /// <summary>
        /// Explicit values 0 to 5 that must keep the register's numbers, so members are not
        /// reordered.
        /// </summary>
        public enum RecallTypes
        {
            None = 0,
            Return = 1,
            Repost = 2,
            Void = 3,
            Order = 4,
            Hold = 5,
        }

        /// <summary>
        /// Values are set explicitly and jump from Layaway = 5 to Drop = 11, so a number from 6 to
        /// 10 cast to this type gives an unnamed value rather than an error.
        /// </summary>
        public enum TransactionTypes
        {
            Sales = 1,
            WorkOrder = 2,
            Quote = 3,
            BackOrder = 4,
            Layaway = 5,
            Drop = 11,
            Payout = 12,
            NoSale = 13,
            Aborted = 14,
            AccountPayment = 15,
            XReport = 16,
            ZReport = 17,
            ZZReport = 18,
            BlindClose = 19,
            AccountAdjustment = 20,
            FinanceCharge = 21
        }
        #endregion
    }
}
