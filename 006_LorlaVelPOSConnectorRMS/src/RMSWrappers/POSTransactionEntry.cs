/*
 * Wraps one line of a register transaction and reads and writes its fields by name through
 * POSWrapper. Item and the three reason codes are cached on first read. Each reason-code setter
 * clears its cache so the next read fetches the register's value again, while Item stays cached
 * for the wrapper's lifetime. Setters for quantity, price, discount and similar values call the
 * register's Set methods with doubles, and Taxable and QuantityPurchased inspect the returned
 * status and throw PermissionException when the register refuses. SetDiscountReason and
 * SetTaxChangeReason look up a reason code by its text through the session before assigning it.
 */
using System;

namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSTransactionEntry : POSWrapper
    {
        /// <summary>
        /// Null until Item is first read, and never reset once set, so later reads skip the
        /// register.
        /// </summary>
        private POSTransactionItem _item;
        /// <summary>
        /// Caches filled by the getters and cleared by the setters of the matching properties.
        /// </summary>
        private POSReasonCode _taxChangeReasonCode;
        private POSReasonCode _discountReasonCode;
        private POSReasonCode _returnReasonCode;

        public static POSTransactionEntry FromRMSObject(object entry)
        {
            if (entry == null)
            {
                return null;
            }
            return new POSTransactionEntry(entry);
        }

        private POSTransactionEntry(object entry)
            : base(entry)
        {
        }
        public int Id
        {
            get
            {
                // The entry's id comes from the register property named PostID.
                return (int)GetProperty("PostID");
            }
        }
        public POSTransactionItem Item
        {
            get
            {
                // If the register returns no item, the cache stays null and the next read asks
                // again.
                if (_item == null)
                {
                    _item = POSTransactionItem.FromRMSObject(GetProperty("Item"));
                }
                return _item;
            }
        }
        public string Description
        {
            get { return (string)GetProperty("Description"); }
            set { SetProperty("Description", value); }
        }
        public string Comment
        {
            get { return (string)GetProperty("Comment"); }
            set { SetProperty("Comment", value); }
        }

        public decimal CostOfGoods
        {
            get { return Convert.ToDecimal(GetProperty("CostOfGoods")); }
        }

        /// <summary>
        /// Not cached: each read builds a new wrapper, or returns null when the line has no tax.
        /// </summary>
        public POSItemTax ItemTax
        {
            get { return POSItemTax.FromRMSObject(GetProperty("ItemTax")); }
            set
            {
                // Sends the underlying register object, or null to clear the tax.
                InvokeMethod("SetItemTax", (value != null ? value.POSObject : null));
            }
        }

        public bool Taxable
        {
            get { return (bool)GetProperty("Taxable"); }
            set
            {
                // The register reports a status code. Success and NotFound are accepted, and any
                // other code throws with the status name in the message, for example "Unable to
                // set taxable status. InsufficientPrivilege" for 500.
                var result = (POSWrapper.StatusCode)InvokeMethod("SetTaxable",
                    value);
                switch (result)
                {
                    case POSWrapper.StatusCode.Success:
                    case POSWrapper.StatusCode.NotFound:
                        break;
                    default:
                        throw new PermissionException(
                            string.Format("Unable to set taxable status. {0}", result));
                }
            }
        }
        public POSSalesRep SalesRep
        {
            get
            {
                // An id of 0 from the register is treated as no sales rep.
                var result = POSSalesRep.FromRMSObject(GetProperty("SalesRep"));
                return (result.Id == 0) ? null : result;
            }
            set
            {
                // Null clears the rep; otherwise the rep is loaded by both Id and Number.
                if (value == null)
                {
                    InvokeMethod("ClearSalesRep");
                }
                else
                {
                    InvokeMethod("LoadSalesRep", value.Id, value.Number);
                }

            }
        }

        public POSTransactionEntry TagBehindEntry
        {
            get
            {
                // Builds a new wrapper on each read, or returns null when the register has no
                // tag-behind entry.
                return POSTransactionEntry.FromRMSObject(GetProperty("TagBehindEntry"));
            }
        }


        public POSReasonCode TaxChangeReasonCode
        {
            get
            {
                if (_taxChangeReasonCode == null)
                {
                    _taxChangeReasonCode = POSReasonCode.FromRMSObject(GetProperty("TaxChangeReasonCode"));
                }
                return _taxChangeReasonCode;
            }
            set
            {
                if (value == null)
                {
                    // The cast makes the params array hold a single null, so the register receives
                    // one null argument.
                    SetProperty("TaxChangeReasonCode", (object)null);
                }
                else
                {
                    SetProperty("TaxChangeReasonCode", value.POSObject);
                }
                // Drops the cached wrapper so the next read reflects what the register now holds
                // rather than the value passed in.
                _taxChangeReasonCode = null;
            }
        }

        public POSReasonCode DiscountReasonCode
        {
            get
            {
                if (_discountReasonCode == null)
                {
                    _discountReasonCode = POSReasonCode.FromRMSObject(GetProperty("DiscountReasonCode"));
                }
                return _discountReasonCode;
            }
            set
            {
                if (value == null)
                {
                    SetProperty("DiscountReasonCode", (object)null);
                }
                else
                {
                    SetProperty("DiscountReasonCode", value.POSObject);
                }
                _discountReasonCode = null;
            }
        }

        public POSReasonCode ReturnReasonCode
        {
            get
            {
                if (_returnReasonCode == null)
                {
                    _returnReasonCode = POSReasonCode.FromRMSObject(GetProperty("ReturnReasonCode"));
                }
                return _returnReasonCode;
            }
            set
            {
                if (value == null)
                {
                    SetProperty("ReturnReasonCode", (object)null);
                }
                else
                {
                    SetProperty("ReturnReasonCode", value.POSObject);
                }
                _returnReasonCode = null;
            }
        }
        public decimal Quantity
        {
            get
            {
                return Convert.ToDecimal(GetProperty("Quantity"));
            }
        }
        public decimal QuantityPurchased
        {
            get
            {
                return Convert.ToDecimal(GetProperty("QuantityPurchased"));
            }
            set
            {
                // The register returns a status; only 500 (InsufficientPrivilege in
                // POSWrapper.StatusCode) throws, and any other value is ignored.
                int retVal = Convert.ToInt32(InvokeMethod("SetQuantityPurchased", Convert.ToDouble(value)));
                if (retVal == 500)
                {
                    throw new PermissionException();
                }
            }
        }

        public decimal QuantityOnOrder
        {
            get
            {
                return Convert.ToDecimal(GetProperty("QuantityOnOrder"));
            }
            set
            {
                // The register's return value is not read here, so no status check takes place.
                InvokeMethod("SetQuantityOnOrder", Convert.ToDouble(value));
            }
        }
        public decimal QuantityRTD
        {
            get
            {
                return Convert.ToDecimal(GetProperty("QuantityRTD"));
            }
        }
        public decimal FullPrice
        {
            get
            {
                return Convert.ToDecimal(GetProperty("FullPrice"));
            }
        }
        public decimal Price
        {
            get
            {
                return Convert.ToDecimal(GetProperty("Price"));
            }
            set
            {
                // The decimal is converted to double before the call, and the result is not read;
                // ExtendedPrice and Discount follow the same pattern.
                InvokeMethod("SetPrice", Convert.ToDouble(value));
            }

        }
        public decimal ExtendedPrice
        {
            get
            {
                return Convert.ToDecimal(GetProperty("ExtendedPrice"));
            }
            set
            {
                InvokeMethod("SetExtendedPrice", Convert.ToDouble(value));
            }
        }


        public decimal Discount
        {
            get
            {
                return Convert.ToDecimal(GetProperty("Discount"));
            }
            set
            {
                InvokeMethod("SetDiscount", Convert.ToDouble(value));
            }
        }
        public PriceSourceCode PriceSource
        {
            get
            {
                return (PriceSourceCode)GetProperty("PriceSource");
            }
            set
            {
                // Written to the register as the enum's integer value.
                SetProperty("PriceSource", (int)value);
            }

        }

        public string Key
        {
            get
            {
                return (string)GetProperty("Key");
            }
        }

        /// <summary>
        /// Returns false without changing anything when the code is blank or the session has no
        /// matching reason; otherwise it assigns the reason and returns true.
        /// </summary>
        public bool SetDiscountReason(POSSession session, string reasonCode)
        {
            if (String.IsNullOrWhiteSpace(reasonCode)) return false;
            POSReasonCode reason = GetLocalReason(session, reasonCode);
            if (reason == null) return false;
            this.DiscountReasonCode = reason;
            return true;
        }
        /// <summary>
        /// Loads the rep by number alone, passing 0 as the id; a blank code leaves the current rep
        /// unchanged.
        /// </summary>
        public void SetSalesRep(string salesRepCode)
        {
            if (String.IsNullOrWhiteSpace(salesRepCode)) return;
            InvokeMethod("LoadSalesRep", 0, salesRepCode);
        }

        /// <summary>
        /// Same lookup as SetDiscountReason, but a blank or unknown code is ignored silently and no
        /// result is returned.
        /// </summary>
        public void SetTaxChangeReason(POSSession session, string reasonCode)
        {
            if (String.IsNullOrWhiteSpace(reasonCode)) return;
            POSReasonCode tcReason = GetLocalReason(session, reasonCode);
            if (tcReason == null) return;
            this.TaxChangeReasonCode = tcReason;
        }

        #region Public Enumerations
        /// <summary>
        /// None = 0 and Retail = 1, then each member counts up by one, so LevelB is 13 and
        /// DiscountProfitMargin is 18. The order must follow the register's numbering because
        /// values go out as integers.
        /// </summary>
        public enum PriceSourceCode
        {
            None = 0,
            Retail = 1,
            QuantityDiscount,
            Buydown,
            Level,
            Sale,
            CashierDiscountFromRetail,
            CashierDiscountFromCurrentPrice,
            CashierDiscountMarkupFromCost,
            CashierDiscountProfitMargin,
            CashierSet,
            Component,
            LevelA,
            LevelB,
            LevelC,
            DiscountFromRetail,
            DiscountFromCurrentPrice,
            DiscountMarkupFromCost,
            DiscountProfitMargin
        }
        #endregion
    }
}
