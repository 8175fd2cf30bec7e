/*
 * Declares a read-only view of per-device connector settings made of property getters only, so a
 * consumer can read the values but not change them through this interface. The settings fall into
 * groups: field sets and column lists, button flags, manager and cashier permission pairs, lookup
 * codes and tender names, session variable numbers, delays, labels, and defaults typed by the
 * loyalty engine namespaces.
 */
using System.Collections.Generic;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Connectors.LoyaltyEngine.Engagements;

namespace LorlaVel.POSConnector.Core
{
    public interface IDeviceSettings
    {
        string LegacyUrl { get; }
        /// <summary>
        /// Field names are held as sets, so each name appears at most once and order carries no
        /// meaning; enabled and required fields come as separate sets for both signup and edit.
        /// </summary>
        ISet<string> QuickSignupEnabledFields { get; }
        ISet<string> QuickSignupRequiredFields { get; }
        ISet<string> QuickEditEnabledFields { get; }
        ISet<string> QuickEditRequiredFields { get; }
        /// <summary>
        /// Columns and sections are lists rather than sets, so they keep their order and may hold
        /// the same name more than once.
        /// </summary>
        IList<string> CustomerSearchColumns { get; }
        IList<string> PurchaseHistoryColumns { get; }
        IList<string> CustomerViewSections { get; }
        bool StatusWindow { get; }
        bool FindCustomerButton { get; }
        bool QuickSignupButton { get; }
        bool QuickEditButton { get; }
        bool CustomerDetailButton { get; }
        bool ApplyCouponButton { get; }
        bool CardBalanceButton { get; }
        bool RecordVisitButton { get; }
        bool ClearCustomerButton { get; }
        bool ScanToRedeemAmountButton { get; }
        bool ScanToRedeemQuantityButton { get; }
        bool MultStoreReturnButton { get; }
        bool CheckInventoryButton { get; }
        bool QuickScanButton { get; }
        bool CardTenderButton { get; }
        bool LoyaltyTenderButton { get; }
        bool CreateOrdersButton { get; }
        bool TransactionOptionsButton { get; }
        bool CalculateCartButton { get; }
        bool CreatePickups { get; }
        /// <summary>
        /// Unlike the other button flags this one is nullable, so an implementation can report a
        /// third state besides true and false.
        /// </summary>
        bool? ConfigureButton { get; }
        bool AddressValidationSupported { get; }
        bool AddressValidationCustomerDefault { get; }
        bool AddressValidationShippingDefault { get; }
        bool ManagerOverrideAddressValidation { get; }
        bool CashierOverrideAddressValidation { get; }
        bool ManagerOverrideQuickSignup { get; }
        bool CashierOverrideQuickSignup { get; }
        /// <summary>
        /// Compliance levels are plain integers; the interface puts no range on them.
        /// </summary>
        int ManagerOverrideComplianceLevel { get; }
        int CashierOverrideComplianceLevel { get; }

        bool GiftEnabled { get; }
        bool ManagerFindCoupons { get; }
        bool CashierFindCoupons { get; }
        bool ManagerChangeAccountNumber { get; }
        bool CashierChangeAccountNumber { get; }
        bool VATEnabled { get; }
        bool DiscountWebExchangeTransaction { get; }
        bool FindCustomerOnInitializeTransaction { get; }
        bool RequireCustomerOnTransaction { get; }
        bool RequireBirthDate { get; }
        bool HideCalculationResults { get; }
        bool DisableAutoCalc { get; }
        string GiftCardActivateLookupCode { get; }
        string GiftCardIncrementLookupCode { get; }
        string GiftCardTenderName { get; }
        string LoyaltyTenderName { get; }
        string ShipServiceLookupCode { get; }
        string SalesTaxLookupCode { get; }
        string ShipTaxChangeReasonCode { get; }
        string ReturnTaxChangeReasonCode { get; }
        int SendDigitalReceipts { get; }
        int PointsSessionVariable { get; }
        int CurrencySessionVariable { get; }
        int TaxSessionVariable { get; }
        int ShippingSessionVariable { get; }
        int ReceiptMessageSessionVariable { get; }
        int CouponCodeSessionVariable { get; }

        int DelayCalcDialogInSeconds { get; }
        int DelayBypassCalculationInSeconds { get; }
        /// <summary>
        /// Declared as the concrete HashSet rather than ISet like the field sets above, so callers
        /// get HashSet members directly.
        /// </summary>
        HashSet<string> ExcludedItems { get; }

        string LoyaltyPointsLabel { get; }
        string LoyaltyCurrencyLabel { get; }
        string Referral1Label { get; }
        string Referral2Label { get; }
        string ParentAccountLabel { get; }

        /// <summary>
        /// Defaults use types from the imported loyalty engine namespaces, next to two plain
        /// strings for state and country.
        /// </summary>
        Channel DefaultChannel { get; }
        EngagementType DefaultEngagementType { get; }
        CustomerType DefaultCustomerType { get; }
        string DefaultState { get; }
        string DefaultCountry { get; }
        FindCustomerSettings FindCustomerOptions { get; }

        bool CustomersAreGlobal { get; }
        bool SetGlobalCustomerFlag { get; }
    }
}
