/*
 * Base for all register wrappers. It holds the late-bound register object and its runtime type and
 * reaches members by name with Type.InvokeMember, so a misspelled name fails only at run time.
 * Derived classes call GetProperty, SetProperty and InvokeMethod. The overloads that take an
 * object work on nested objects, such as a tender's descriptor, using that object's own type.
 */
using System;
using System.Reflection;

using System.Data.OleDb;

namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public abstract class POSWrapper
    {
        public POSWrapper(object obj)
        {
            this.POSObject = obj;
            // GetType on a null object throws, which is why every FromRMSObject returns null
            // before reaching this constructor.
            this.Type = obj.GetType();
        }

        public object POSObject { get; private set; }
        protected System.Type Type { get; private set; }

        #region Wrapper Methods
        /// <summary>
        /// Extra arguments act as property indexes; HasPrivilege uses this to pass the privilege
        /// number.
        /// </summary>
        protected object GetProperty(string property, params object[] indexes)
        {
            return GetProperty(this.Type, this.POSObject, property, indexes);
        }
        protected object GetProperty(object obj, string property, params object[] indexes)
        {
            return GetProperty(obj.GetType(), obj, property, indexes);
        }
        protected object GetProperty(System.Type type, object obj, string property, params object[] indexes)
        {
            return type.InvokeMember(property,
                BindingFlags.GetProperty,
                null, obj, indexes);
        }

        protected void SetProperty(string property, params object[] values)
        {
            this.Type.InvokeMember(property,
                BindingFlags.SetProperty,
                null, this.POSObject, values ?? new object[1]);
        }

        protected object InvokeMethod(string method, params object[] parameters)
        {
            return InvokeMethod(this.Type, this.POSObject, method, parameters);
        }

        protected object InvokeMethod(object obj, string method, params object[] parameters)
        {
            System.Type type = obj.GetType();
            return InvokeMethod(type, obj, method, parameters);
        }

        protected object InvokeMethod(System.Type type, object obj, string method, params object[] parameters)
        {

            return type.InvokeMember(method,
                        System.Reflection.BindingFlags.InvokeMethod,
                        null, obj, parameters);
        }
        protected POSReasonCode GetLocalReason(POSSession session, string code)
        {
            return session.GetReasonCode(code);
        }
        #endregion

        #region Public Enumerations
        /// <summary>
        /// Status numbers returned by register methods; POSTransactionEntry accepts Success and
        /// NotFound when setting Taxable and checks for 500 when setting QuantityPurchased.
        /// </summary>
        public enum StatusCode
        {
            Success = 0,
            ServerFail = 100,
            NotFound = 200,
            Validation = 300,
            InvalidOperation = 400,
            InsufficientPrivilege = 500,
            FileIOFail = 600,
            HardwareFail = 700,
            General = 800,
            Warning = 900
        }
        #endregion
    }
}
