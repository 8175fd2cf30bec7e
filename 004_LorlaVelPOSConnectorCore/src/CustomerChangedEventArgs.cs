using System;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Determines behavior when a duplicate customer record is encountered.
    /// </summary>
    public enum DuplicateAction
    {
        /// <summary>
        /// Cancel
        /// </summary>
        Cancel = 0x0000,
        /// <summary>
        /// Use the selected customer record.
        /// </summary>
        Load = 0x0001,
        /// <summary>
        /// Create a new customer record.
        /// </summary>
        Create = 0x0002,
    }

    /// <summary>
    /// Customer Finding modes
    /// </summary>
    [Flags]
    public enum FindCustomerSettings
    {
        /// <summary>
        /// None
        /// </summary>
        None = 0x0000,
        /// <summary>
        /// Quick Signup mode
        /// </summary>
        QuickSignup = 0x0001,
        /// <summary>
        /// Create a new customer if needed
        /// </summary>
        NewCustomer = 0x0002,
        /// <summary>
        /// View customer
        /// </summary>
        ViewCustomer = 0x0004,
    }

    /// <summary>
    /// A delegate containing the event detail of a customer's account being changed.
    /// </summary>
    public delegate void CustomerChangedEventHandler(object sender, CustomerChangedEventArgs e);
}
