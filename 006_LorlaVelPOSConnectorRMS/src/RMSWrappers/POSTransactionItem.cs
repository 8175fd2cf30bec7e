/*
 * Wraps the register item behind a transaction line, reading its id, lookup code, tax id, flags
 * and prices by name; only Weight can be written. POSTransactionEntry.Item creates and caches this
 * wrapper, and RMSHelpers compares its LookupCode against the configured shipping and sales-tax
 * codes.
 */
using System;
namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSTransactionItem : POSWrapper
    {
        #region Public Methods
        public static POSTransactionItem FromRMSObject(object item)
        {
            if (item == null)
            {
                return null;
            }
            return new POSTransactionItem(item);
        }
        #endregion

        #region Private Methods
        private POSTransactionItem(object item)
            : base(item)
        {

        }
        #endregion

        #region Public Properties
        public int Id
        {
            get
            {
                return (int)GetProperty("Id");
            }
        }
        public string LookupCode
        {
            get
            {
                // Exposed as LookupCode but read from the register's ItemLookupCode property;
                // RMSHelpers trims it before comparing.
                return (string)GetProperty("ItemLookupCode");
            }
        }
        public decimal Weight
        {
            get
            {
                return Convert.ToDecimal(GetProperty("Weight"));
            }
            set
            {
                // Sent to the register as a double, the reverse of the getter's decimal
                // conversion.
                SetProperty("Weight", Convert.ToDouble(value));
            }
        }
        public int TaxId
        {
            get
            {
                return (int)GetProperty("TaxId");
            }
        }
        public bool Taxable
        {
            get
            {
                return (bool)GetProperty("Taxable");
            }
        }
        public decimal Price
        {
            get
            {
                // Prices go through Convert.ToDecimal, so any numeric type the register returns
                // converts, while flags and ids are cast directly and throw on a different type.
                return Convert.ToDecimal(GetProperty("Price"));
            }
        }
        public decimal PriceA
        {
            get
            {
                return Convert.ToDecimal(GetProperty("PriceA"));
            }
        }
        public decimal PriceB
        {
            get
            {
                return Convert.ToDecimal(GetProperty("PriceB"));
            }
        }
        public decimal PriceC
        {
            get
            {
                return Convert.ToDecimal(GetProperty("PriceC"));
            }
        }
        public decimal SalePrice
        {
            get
            {
                return Convert.ToDecimal(GetProperty("SalePrice"));
            }
        }
        public bool PriceMustBeEntered
        {
            get
            {
                return (bool)GetProperty("PriceMustBeEntered");
            }
        }
        public bool NotDiscountable
        {
            get
            {
                return (bool)GetProperty("NotDiscountable");
            }
        }

        #endregion
    }
}
