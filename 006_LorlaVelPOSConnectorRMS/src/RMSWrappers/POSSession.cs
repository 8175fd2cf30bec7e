/*
 * Wraps an RMS session object and reaches its members by name through the base class's
 * InvokeMethod, GetProperty and SetProperty. Configuration, Cashier and Transaction are each
 * fetched on first read and then cached. InitializeTransaction clears the cached transaction, so
 * the next read fetches a fresh one. Reason codes are loaded once into a lookup keyed by
 * lowercased code.
 */
using System;
using System.Collections.Generic;

namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSSession : POSWrapper
    {        
        /// <summary>
        /// A null session yields null instead of a wrapper, so callers must check the result.
        /// </summary>
        public static POSSession FromRMSObject(object session)
        {
            if (session == null)
            {
                return null;
            }
            return new POSSession(session);
        }

        public POSSession(object session)
            : base(session)
        {
        }

        /// <summary>
        /// Success means the RMS call returned zero. The cached transaction is cleared whatever the
        /// result.
        /// </summary>
        public bool InitializeTransaction()
        {
            object result = InvokeMethod("InitializeTransaction");
            _transaction = null;
            return Convert.ToInt32(result) == 0;
        }

        private POSConfiguration _configuration;
        public POSConfiguration Configuration
        {
            get
            {
                if (_configuration == null)
                {
                    _configuration = POSConfiguration.FromRMSObject(GetProperty("Configuration"));
                }
                return _configuration;
            }
        }

        private POSCashier _cashier;
        public POSCashier Cashier
        {
            get
            {
                if (_cashier == null)
                {
                    _cashier = POSCashier.FromRMSObject(GetProperty("Cashier"));
                }
                return _cashier;
            }
        }

        private POSTransaction _transaction;
        public POSTransaction Transaction
        {
            get
            {
                if (_transaction == null)
                {
                    _transaction = POSTransaction.FromRMSObject(GetProperty("Transaction"));
                }
                return _transaction;
            }
        }

        /// <summary>
        /// The slot number is passed as the index argument of the indexed RMS property.
        /// </summary>
        public object Variable(int slot)
        {
            return GetProperty("Variable", slot);
        }
        
        public void SetVariable(int slot, object value)
        {
            SetProperty("Variable", slot, value);
        }

        private Dictionary<string, POSReasonCode> _reasonCodes;        
        public POSReasonCode GetReasonCode(string code)
        {
            POSReasonCode reasonCode;
            // The list is built on the first call only, so codes added in RMS afterward are not
            // seen.
            if (_reasonCodes == null)
            {
                object result = GetProperty("ReasonCodes");                
                _reasonCodes = new Dictionary<string, POSReasonCode>();
                foreach (var reasonCodeObj in (System.Collections.IEnumerable)result)
                {
                    if (reasonCodeObj != null)
                    {
                        var rc = POSReasonCode.FromRMSObject(reasonCodeObj);
                        // Codes that differ only in case collide, and the later one wins. For
                        // example, "RET" followed by "ret" leaves only the second.
                        _reasonCodes[rc.Code.ToLowerInvariant()] = rc;
                    }
                }
            }
            // The lookup lowercases the argument too, so "Ret" finds a code stored as "RET". An
            // unknown code returns null.
            if (!_reasonCodes.TryGetValue(code.ToLowerInvariant(), out reasonCode))
            {
                return null;
            }
            return reasonCode;
        }
    }
}
