/*
 * Wraps a cashier object from the register and reads its fields by name through the reflection
 * helpers of POSWrapper. FromRMSObject returns null for a null object, so callers must check
 * before use.
 */
namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSCashier : POSWrapper
    {
        #region Public Methods
        public static POSCashier FromRMSObject(object cashier)
        {
            if (cashier == null)
            {
                return null;
            }
            return new POSCashier(cashier);
        }
        #endregion

        #region Private Methods
        private POSCashier(object cashierObj)
            : base(cashierObj)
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

        public string FirstName
        {
            get
            {
                return (string)GetProperty("FirstName");
            }
        }

        public string LastName
        {
            get
            {
                return (string)GetProperty("LastName");
            }
        }

        public string Name
        {
            get
            {
                return (string)GetProperty("Name");
            }
        }

        public string Number
        {
            get
            {
                return (string)GetProperty("Number");
            }
        }

        /// <summary>
        /// Passes the enum's integer as the argument of the register's HasPrivilege property, so
        /// the enum order must match the register's numbering; ManagerRights, for example, is sent
        /// as 9.
        /// </summary>
        public bool HasPrivilege(Privileges privilege)
        {
            return (bool)GetProperty("HasPrivilege", (int)privilege);
        }

        #endregion

        #region Public Enumerations

        /// <summary>
        /// Values count up from AccessCost = 0 with no gaps through AllowAborts = 22, so inserting
        /// or reordering a member shifts every later number sent to the register. ChangeTaxFlag
        /// shares AccessTaxing's value 11, so both names test the same privilege.
        /// </summary>
        public enum Privileges
        {
            AccessCost = 0,
            AccessJournal,
            AllowExitPOS,
            AllowViewGraphs,
            AllowXReports,
            AllowTimeClockEdit,
            AllowTimeClockViewOthers,
            AllowOpeningAmountsEntry,
            AllowClosingAmountsEntry,
            ManagerRights,
            AccessPricing,
            AccessTaxing,
            AllowNoSales,
            AllowPayouts,
            AllowHolds,
            BlindCloseout,
            AdministratorRights,
            AllowZReports,
            AllowTransactionEntryDeletion,
            AllowViewAllCustomers,
            AllowEmptyTransactions,
            AllowEmployeeDiscounts,
            AllowAborts,
            // Name the VB shipping hook uses for the taxing privilege.
            ChangeTaxFlag = AccessTaxing
        }
        #endregion
    }
}
