/*
 * Wraps a register tender line. Display, AccountNumber, AmountIn and AmountOut read and write the
 * tender's own properties by name, and Reset calls the register's Reset method. Description,
 * tender id and key come from a nested Descriptor object, and each returns a fallback when that
 * object is null.
 */
using System;

namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSTender : POSWrapper
    {
        #region Public Methods
        public static POSTender FromRMSObject(object tender)
        {
            if (tender == null)
            {
                return null;
            }
            return new POSTender(tender);
        }
        #endregion

        #region Private Methods
        private POSTender(object tenderObj)
            : base(tenderObj)
        {

        }
        #endregion

        #region Public Properties
        public bool Display
        {
            get
            {
                return (bool)GetProperty("Display");
            }
            set
            {
                SetProperty("Display", value);
            }
        }

        public string Description
        {
            get
            {
                // Calls InvokeMember directly instead of GetProperty, then reads Description from
                // the descriptor using the descriptor's own runtime type.
                object descriptor = Type.InvokeMember("Descriptor",
                        System.Reflection.BindingFlags.GetProperty,
                        null, POSObject, null);
                if (descriptor == null)
                {
                    return null;
                }

                return (string)descriptor.GetType().InvokeMember("Description",
                        System.Reflection.BindingFlags.GetProperty,
                        null, descriptor, null);
            }
        }

        public string AccountNumber
        {
            get
            {
                return (string)GetProperty("AccountNumber");
            }
            set
            {
                SetProperty("AccountNumber", value);
            }
        }

        #endregion

        #region Public Methods
        public void Reset()
        {
            InvokeMethod("Reset");
        }
        #endregion

        #region Internal Properties
        public int TenderId
        {
            get
            {
                // A tender with no descriptor reports id 0 instead of throwing.
                object descriptor = GetProperty("Descriptor");
                if (descriptor == null)
                {
                    return 0;
                }
                // The GetProperty overload that takes an object binds against the descriptor's own
                // type, not the tender's.
                return (int)GetProperty(descriptor, "TenderID");
            }
        }

        public string Key
        {
            get
            {
                object descriptor = GetProperty("Descriptor");
                if (descriptor == null)
                {
                    return null;
                }
                return (string)GetProperty(descriptor, "Key");
            }
        }
        public decimal AmountIn
        {
            get
            {
                // Convert.ToDecimal accepts whatever numeric type the register returns, such as
                // double, where a direct unboxing cast to decimal would throw.
                return Convert.ToDecimal(GetProperty("AmountIn"));
            }
            set
            {
                SetProperty("AmountIn", Convert.ToDecimal(value));
            }
        }
        public decimal AmountOut
        {
            get
            {
                return Convert.ToDecimal(GetProperty("AmountOut"));
            }
            set
            {
                SetProperty("AmountOut", Convert.ToDecimal(value));
            }
        }
        #endregion
    }
}
