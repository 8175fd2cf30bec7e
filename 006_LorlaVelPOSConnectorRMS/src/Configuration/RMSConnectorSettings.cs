/*
 * Typed, machine-level settings store. Each property reads a key through GetValue, passing the
 * property's own name and a default, and writes through SetValue under the same name. Current
 * creates a single cached instance on first use and calls Load on it before returning it.
 * Constructing the class directly skips that Load.
 */
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Base.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    /// <summary>
    /// Passing Settings.Level.Machine to the base constructor places every value here at machine
    /// level.
    /// </summary>
    public class RMSConnectorSettings : Settings
    {
        /// <summary>
        /// Cache filled by the first read of Current. Every later read returns the same object.
        /// </summary>
        private static RMSConnectorSettings _instance;
        
        public RMSConnectorSettings() : base(Settings.Level.Machine)
        {
        }

        /// <summary>
        /// The first read creates the instance and calls Load. Later reads skip both steps, so
        /// values changed elsewhere are not reloaded.
        /// </summary>
        public static RMSConnectorSettings Current
        {
            get
            {
                if (_instance != null) return _instance;
                _instance = new RMSConnectorSettings();
                _instance.Load();
                return _instance;
            }
        }

        /// <summary>
        /// Flag with false passed as its default. Most boolean settings below follow this same
        /// pattern.
        /// </summary>
        public bool DisableProcessing
        {
            get { return (bool)GetValue("DisableProcessing", false); }
            set { SetValue("DisableProcessing", value); }
        }

        public bool NoLoyaltyProcessing
        {
            get { return (bool)GetValue("NoLoyaltyProcessing", false); }
            set { SetValue("NoLoyaltyProcessing", value); }
        }

        public string LoyaltyTenderName
        {
            // Unlike the other settings, the two tender name settings are strings, with "Loyalty
            // Program" and "Gift Card" passed as defaults.
            get { return (string)GetValue("LoyaltyTenderName", "Loyalty Program"); }
            set { SetValue("LoyaltyTenderName", value); }
        }

        public string GiftCardTenderName
        {
            get { return (string)GetValue("GiftCardTenderName", "Gift Card"); }
            set { SetValue("GiftCardTenderName", value); }
        }

        public bool CashierFindCoupons
        {
            get { return (bool)GetValue("CashierFindCoupons", false); }
            set { SetValue("CashierFindCoupons", value); }
        }

        public bool ManagerFindCoupons
        {
            get { return (bool)GetValue("ManagerFindCoupons", false); }
            set { SetValue("ManagerFindCoupons", value); }
        }

        /// <summary>
        /// Stored as an int rather than a bool, with 0 passed as its default.
        /// </summary>
        public int SendDigitalReceipts
        {
            get { return (int)GetValue("SendDigitalReceipts", 0); }
            set { SetValue("SendDigitalReceipts", value); }
        }

        public bool ShowPOSConnectorOnInitializeTransaction
        {
            get { return (bool)GetValue("ShowPOSConnectorOnInitializeTransaction", false); }
            set { SetValue("ShowPOSConnectorOnInitializeTransaction", value); }
        }

        public bool RequirePOSConnectorCustomerOnTransaction
        {
            get { return (bool)GetValue("RequirePOSConnectorCustomerOnTransaction", false); }
            set { SetValue("RequirePOSConnectorCustomerOnTransaction", value); }
        }

        public bool VATEnabled
        {
            get { return (bool)GetValue("VATEnabled", false); }
            set { SetValue("VATEnabled", value); }
        }

        public bool DisableAutoLoyaltyCalc
        {
            get { return (bool)GetValue("DisableAutoLoyaltyCalc", false); }
            set { SetValue("DisableAutoLoyaltyCalc", value); }
        }

        public bool DiscountWebExchangeTransactions
        {
            get { return (bool)GetValue("DiscountWebExchangeTransactions", false); }
            set { SetValue("DiscountWebExchangeTransactions", value); }
        }

        public bool HideLoyaltyCalculationResults
        {
            get { return (bool)GetValue("HideLoyaltyCalculationResults", false); }
            set { SetValue("HideLoyaltyCalculationResults", value); }
        }

        public bool DelayLoyaltyCalculationCancelDialog
        {
            get { return (bool)GetValue("DelayLoyaltyCalculationCancelDialog", false); }
            set { SetValue("DelayLoyaltyCalculationCancelDialog", value); }
        }

        /// <summary>
        /// Number of seconds, with 0 passed as its default. It is kept separately from the
        /// DelayLoyaltyCalculationCancelDialog flag above it.
        /// </summary>
        public int LoyaltyCalculationCancelDelayInSeconds
        {
            get { return (int)GetValue("LoyaltyCalculationCancelDelayInSeconds", 0); }
            set { SetValue("LoyaltyCalculationCancelDelayInSeconds", value); }
        }

        public bool DelayTransactionSubmission
        {
            get { return (bool)GetValue("DelayTransactionSubmission", false); }
            set { SetValue("DelayTransactionSubmission", value); }
        }

        /// <summary>
        /// The session variable settings are ints. Points defaults to 2 and currency to 3, while
        /// tax, shipping and coupon code default to 0.
        /// </summary>
        public int PointsSessionVariable
        {
            get { return (int)GetValue("PointsSessionVariable", 2); }
            set { SetValue("PointsSessionVariable", value); }
        }

        public int CurrencySessionVariable
        {
            get { return (int)GetValue("CurrencySessionVariable", 3); }
            set { SetValue("CurrencySessionVariable", value); }
        }

        public int TaxSessionVariable
        {
            get { return (int)GetValue("TaxSessionVariable", 0); }
            set { SetValue("TaxSessionVariable", value); }
        }

        public int ShippingSessionVariable
        {
            get { return (int)GetValue("ShippingSessionVariable", 0); }
            set { SetValue("ShippingSessionVariable", value); }
        }

        public int CouponCodeSessionVariable
        {
            get { return (int)GetValue("CouponCodeSessionVariable", 0); }
            set { SetValue("CouponCodeSessionVariable", value); }
        }

        /// <summary>
        /// Settings from here on come in cashier and manager pairs with separate keys, so the two
        /// roles can be configured independently.
        /// </summary>
        public bool CashierCanVerifyAge
        {
            get { return (bool)GetValue("CashierCanVerifyAge", false); }
            set { SetValue("CashierCanVerifyAge", value); }
        }

        public bool ManagerCanVerifyAge
        {
            get { return (bool)GetValue("ManagerCanVerifyAge", false); }
            set { SetValue("ManagerCanVerifyAge", value); }
        }

        /// <summary>
        /// Override level for compliance, an int with 0 passed as its default, paired with
        /// ManagerComplianceOverrideLevel.
        /// </summary>
        public int CashierComplianceOverrideLevel
        {
            get { return (int)GetValue("CashierComplianceOverrideLevel", 0); }
            set { SetValue("CashierComplianceOverrideLevel", value); }
        }

        public int ManagerComplianceOverrideLevel
        {
            get { return (int)GetValue("ManagerComplianceOverrideLevel", 0); }
            set { SetValue("ManagerComplianceOverrideLevel", value); }
        }

        public bool CashierOverrideCompliance
        {
            get { return (bool)GetValue("CashierOverrideCompliance", false); }
            set { SetValue("CashierOverrideCompliance", value); }
        }

        public bool ManagerOverrideCompliance
        {
            get { return (bool)GetValue("ManagerOverrideCompliance", false); }
            set { SetValue("ManagerOverrideCompliance", value); }
        }

        /// <summary>
        /// Standalone flag with no cashier and manager pair, passed false as its default.
        /// </summary>
        public bool AllowPickupOrderCreation
        {
            get { return (bool)GetValue("AllowPickupOrderCreation", false); }
            set { SetValue("AllowPickupOrderCreation", value); }
        }

        public bool CashierOverrideQuantityLimits
        {
            get { return (bool)GetValue("CashierOverrideQuantityLimits", false); }
            set { SetValue("CashierOverrideQuantityLimits", value); }
        }

        public bool ManagerOverrideQuantityLimits
        {
            get { return (bool)GetValue("ManagerOverrideQuantityLimits", false); }
            set { SetValue("ManagerOverrideQuantityLimits", value); }
        }

        /// <summary>
        /// Master flag for email auto-registration. The two settings after it are the cashier and
        /// manager override flags for the same feature.
        /// </summary>
        public bool EnableEmailAutoRegistration
        {
            get { return (bool)GetValue("EnableEmailAutoRegistration", false); }
            set { SetValue("EnableEmailAutoRegistration", value); }
        }

        public bool CashierOverrideEmailAutoRegistration
        {
            get { return (bool)GetValue("CashierOverrideEmailAutoRegistration", false); }
            set { SetValue("CashierOverrideEmailAutoRegistration", value); }
        }

        public bool ManagerOverrideEmailAutoRegistration
        {
            get { return (bool)GetValue("ManagerOverrideEmailAutoRegistration", false); }
            set { SetValue("ManagerOverrideEmailAutoRegistration", value); }
        }
    }
}
