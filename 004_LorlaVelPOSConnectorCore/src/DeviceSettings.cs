/*
 * Builds a settings object for a point-of-sale device, either by translating a loyalty-engine
 * DeviceProfile or by filling in fixed fallback values. FromProfile reads four parts of the
 * profile: capability keys checked only for presence, the snippet settings' role and capability
 * lists, free-form string settings parsed into int or bool with defaults, and per-role permission
 * entries. Small private helpers handle each kind of lookup. FromDefaults assigns its values by
 * hand and needs no profile. Every property has a private setter, so callers can read values but
 * only the class can set them.
 */
using lorlaVel.Connectors.LoyaltyEngine;
using Engagements = lorlaVel.Connectors.LoyaltyEngine.Engagements;
using LorlaVel.VSFramework.Base.Utilities;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;


namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Instances come only from FromProfile or FromDefaults, and outside code can then only read
    /// the values.
    /// </summary>
    public class DeviceSettings : IDeviceSettings
    {
        /// <summary>
        /// Private, so code outside the class must obtain instances through the two static
        /// factories below.
        /// </summary>
        private DeviceSettings()
        {
        }


        /// <summary>
        /// Maps a DeviceProfile onto settings using four lookup styles. ContainsKey on Capabilities
        /// makes a flag true just because the key exists, whatever its value. Contains on the
        /// POSSnippetSettings lists falls back to the literal after ?? when POSSnippetSettings is
        /// null. String Settings entries go through GetBoolSetting, GetIntSetting or
        /// GetNullableBoolSetting and fall back when missing or unparsable. Permissions and
        /// PermissionLevels are read per role. Plain string settings stay null when the key is
        /// absent, while the label settings fall back to display text.
        /// </summary>
        public static DeviceSettings FromProfile(DeviceProfile profile)
        {
            // When POSSnippetSettings is null, coupon lookup for both roles and the FindCustomer,
            // ViewCustomer and ClearCustomer buttons become true. The other snippet buttons and
            // both customer-selection switches become false. FindCustomerOptions starts from None
            // and ORs in the flag parsed from each option string, so the order of the strings does
            // not affect the result.
            return new DeviceSettings
            {
                LegacyUrl = profile.LegacyUrl,

                GiftEnabled = profile.Capabilities.ContainsKey("GiftEnabled"),

                ManagerFindCoupons = profile.POSSnippetSettings?.CouponLookup.Roles.Contains("Manager") ?? true,
                CashierFindCoupons = profile.POSSnippetSettings?.CouponLookup.Roles.Contains("Cashier") ?? true,

                FindCustomerButton = profile.POSSnippetSettings?.Capabilities.Contains("FindCustomer") ?? true,
                MultStoreReturnButton = profile.POSSnippetSettings?.Capabilities.Contains("ReturnOrder") ?? false,
                CheckInventoryButton = profile.POSSnippetSettings?.Capabilities.Contains("CheckInventory") ?? false,
                QuickSignupButton = profile.POSSnippetSettings?.Capabilities.Contains("QuickSignup") ?? false,
                QuickEditButton = profile.POSSnippetSettings?.Capabilities.Contains("QuickEdit") ?? false,
                CustomerDetailButton = profile.POSSnippetSettings?.Capabilities.Contains("ViewCustomer") ?? true,
                ApplyCouponButton = profile.POSSnippetSettings?.Capabilities.Contains("ApplyCoupon") ?? false,
                CardBalanceButton = profile.POSSnippetSettings?.Capabilities.Contains("CardBalance") ?? false,
                RecordVisitButton = profile.POSSnippetSettings?.Capabilities.Contains("RecordVisit") ?? false,
                ClearCustomerButton = profile.POSSnippetSettings?.Capabilities.Contains("ClearCustomer") ?? true,
                QuickScanButton = profile.POSSnippetSettings?.Capabilities.Contains("QuickScan") ?? false,
                CreateOrdersButton = profile.POSSnippetSettings?.Capabilities.Contains("CreateOrder") ?? false,
                CreatePickups = profile.POSSnippetSettings?.Capabilities.Contains("CreatePickups") ?? false,
                ScanToRedeemAmountButton = profile.POSSnippetSettings?.Capabilities.Contains("ScanToRedeemAmount") ?? false,
                ScanToRedeemQuantityButton = profile.POSSnippetSettings?.Capabilities.Contains("ScanToRedeemQuantity") ?? false,

                StatusWindow = profile.Capabilities.ContainsKey("StatusWindow"),
                CardTenderButton = profile.Capabilities.ContainsKey("CardTender"),
                LoyaltyTenderButton = profile.Capabilities.ContainsKey("LoyaltyTender"),
                TransactionOptionsButton = profile.Capabilities.ContainsKey("TransactionOptions"),
                CalculateCartButton = profile.Capabilities.ContainsKey("CalculateCart"),

                AddressValidationSupported = profile.Capabilities.ContainsKey("AddressValidationSupported"),
                AddressValidationCustomerDefault = profile.Capabilities.ContainsKey("AddressValidationCustomerDefault"),
                AddressValidationShippingDefault = profile.Capabilities.ContainsKey("AddressValidationShippingDefault"),

                ManagerOverrideAddressValidation = IsManagerPermitted(profile, "OverrideAddressValidation"),
                CashierOverrideAddressValidation = IsCashierPermitted(profile, "OverrideAddressValidation"),

                ManagerOverrideQuickSignup = IsManagerPermitted(profile, "OverrideSignup"),
                CashierOverrideQuickSignup = IsCashierPermitted(profile, "OverrideSignup"),

                ManagerOverrideComplianceLevel = GetManagerPermissionLevel(profile, "ComplianceOverride"),
                CashierOverrideComplianceLevel = GetCashierPermissionLevel(profile, "ComplianceOverride"),

                VATEnabled = GetBoolSetting(profile, "VATEnabled", false),
                DiscountWebExchangeTransaction = GetBoolSetting(profile, "DiscountWebExchangeTransaction", false),
                FindCustomerOnInitializeTransaction = profile.POSSnippetSettings?.EnableAutoCustomerSelection ?? false,
                RequireBirthDate = GetBoolSetting(profile, "RequireBirthDate", false),
                RequireCustomerOnTransaction = profile.POSSnippetSettings?.RequireCustomerSelection ?? false,
                HideCalculationResults = GetBoolSetting(profile, "HideCalculationResults", false),
                DisableAutoCalc = GetBoolSetting(profile, "DisableAutoCalc", false),

                ConfigureButton = GetNullableBoolSetting(profile, "ConfigureButton"),

                GiftCardActivateLookupCode = profile.Settings.TryGetValue("GiftCardActivateLookupCode")?.Value,
                GiftCardIncrementLookupCode = profile.Settings.TryGetValue("GiftCardIncrementLookupCode")?.Value,
                GiftCardTenderName = profile.Settings.TryGetValue("GiftCardTenderName")?.Value,
                LoyaltyTenderName = profile.Settings.TryGetValue("LoyaltyTenderName")?.Value,

                ShipServiceLookupCode = !string.IsNullOrWhiteSpace(profile.ShippingAllocationCode) ? profile.ShippingAllocationCode : profile.Settings.TryGetValue("ShipServiceLookupCode")?.Value,
                SalesTaxLookupCode = !string.IsNullOrWhiteSpace(profile.SalesTaxAllocationCode) ? profile.SalesTaxAllocationCode : profile.Settings.TryGetValue("SalesTaxLookupCode")?.Value,

                ShipTaxChangeReasonCode = profile.Settings.TryGetValue("ShipTaxChangeReasonCode")?.Value,
                ReturnTaxChangeReasonCode = profile.Settings.TryGetValue("ReturnTaxChangeReasonCode")?.Value,

                CustomersAreGlobal = GetBoolSetting(profile, "CustomersAreGlobal", true),
                SetGlobalCustomerFlag = GetBoolSetting(profile, "SetGlobalCustomerFlag", true),
                SendDigitalReceipts = GetIntSetting(profile, "SendDigitalReceipts"),

                PointsSessionVariable = GetIntSetting(profile, "PointsSessionVariable"),
                CurrencySessionVariable = GetIntSetting(profile, "CurrencySessionVariable"),
                TaxSessionVariable = GetIntSetting(profile, "TaxSessionVariable"),
                ShippingSessionVariable = GetIntSetting(profile, "ShippingSessionVariable"),
                CouponCodeSessionVariable = GetIntSetting(profile, "CouponCodeSessionVariable"),
                ReceiptMessageSessionVariable = GetIntSetting(profile, "ReceiptMessageSessionVariable"),

                DelayCalcDialogInSeconds = GetIntSetting(profile, "DelayCalcDialogInSeconds"),
                DelayBypassCalculationInSeconds = GetIntSetting(profile, "DelayBypassCalculationInSeconds"),

                DefaultChannel = profile.DefaultChannel,
                DefaultState = profile.DefaultState?.Code ?? "",
                DefaultCountry = profile.DefaultCountry ?? "",
                DefaultEngagementType = profile.DefaultEngagementType,
                DefaultCustomerType = profile.DefaultCustomerType,
                DefaultPriceLevel = profile.DefaultPriceLevel,

                PurchaseHistoryColumns = profile.POSSnippetSettings.PurchaseHistoryColumns,
                CustomerSearchColumns = profile.POSSnippetSettings.CustomerSearchColumns,
                CustomerViewSections = profile?.POSSnippetSettings.CustomerViewSections,

                ExcludedItems = new HashSet<string>(profile.CapabilityOrderedLists.TryGetValue("ExcludedItems", DeviceProfileCapabilityOrderedList.Empty).Fields.Select(f => f.Code.ToLower())),

                LoyaltyPointsLabel = profile.Settings.TryGetValue("LoyaltyPointsLabel")?.Value ?? "Loyalty Points",
                LoyaltyCurrencyLabel = profile.Settings.TryGetValue("LoyaltyPointsCurrency")?.Value ?? "Loyalty Currency",

                Referral1Label = profile.Settings.TryGetValue("Referral1Label")?.Value ?? "Referral 1",
                Referral2Label = profile.Settings.TryGetValue("Referral2Label")?.Value ?? "Referral 2",
                ParentAccountLabel = profile.Settings.TryGetValue("ParentAccountLabel")?.Value ?? "Parent Account",

                FindCustomerOptions = profile.POSSnippetSettings.FindCustomerOptions.Aggregate(FindCustomerSettings.None, (o, value) => o | FindCustomerSettingsFromString(value))
            };
        }


        /// <summary>
        /// Turns one option string into a flag. Null, blank or unrecognised text maps to None, so a
        /// bad entry adds nothing to the OR in FromProfile.
        /// </summary>
        private static FindCustomerSettings FindCustomerSettingsFromString(String value)
        {
            if (String.IsNullOrWhiteSpace(value))
            {
                return FindCustomerSettings.None;
            }

            // Enum.TryParse is case-insensitive here and also accepts comma-separated names and
            // numeric text. For example, "quicksignup" gives QuickSignup, "QuickSignup,
            // ViewCustomer" gives both flags, and "Nope" falls through to None. So the list
            // ["quicksignup", "", "Nope"] aggregates to QuickSignup.
            if (Enum.TryParse(value, true, out FindCustomerSettings settings))
            {
                return settings;
            }

            return FindCustomerSettings.None;
        }


        /// <summary>
        /// Copied from the profile unchanged; FromDefaults leaves it null.
        /// </summary>
        [JsonProperty]
        public string LegacyUrl { get; private set; }


        /// <summary>
        /// FromProfile sets this true whenever a "GiftEnabled" capability key exists, even if its
        /// value says otherwise. FromDefaults sets it true.
        /// </summary>
        [JsonProperty]
        public bool GiftEnabled { get; private set; }


        /// <summary>
        /// This and CashierFindCoupons are true when the coupon-lookup role list names "Manager" or
        /// "Cashier" respectively, and both are true when the profile has no snippet settings.
        /// </summary>
        [JsonProperty]
        public bool ManagerFindCoupons { get; private set; }


        [JsonProperty]
        public bool CashierFindCoupons { get; private set; }


        /// <summary>
        /// Neither factory assigns this, so it stays false on instances they build.
        /// </summary>
        [JsonProperty]
        public bool CashierChangeAccountNumber { get; private set; }


        /// <summary>
        /// Neither factory assigns this, so its initializer is the only source of a value and
        /// factory-built instances hold true.
        /// </summary>
        [JsonProperty]
        public bool ManagerChangeAccountNumber { get; private set; } = true;


        /// <summary>
        /// Like the other snippet buttons, this is true when the snippet capability list names it.
        /// The list codes do not always match the property names: "ReturnOrder" drives
        /// MultStoreReturnButton, "ViewCustomer" drives CustomerDetailButton, and "CreateOrder"
        /// drives CreateOrdersButton.
        /// </summary>
        [JsonProperty]
        public bool FindCustomerButton { get; private set; }


        [JsonProperty]
        public bool MultStoreReturnButton { get; private set; }


        [JsonProperty]
        public bool CheckInventoryButton { get; private set; }


        /// <summary>
        /// FromDefaults turns this and QuickEditButton on, but FromProfile turns both off when the
        /// profile has no snippet settings.
        /// </summary>
        [JsonProperty]
        public bool QuickSignupButton { get; private set; }


        [JsonProperty]
        public bool QuickEditButton { get; private set; }


        [JsonProperty]
        public bool CustomerDetailButton { get; private set; }


        [JsonProperty]
        public bool ApplyCouponButton { get; private set; }


        [JsonProperty]
        public bool CardBalanceButton { get; private set; }


        [JsonProperty]
        public bool RecordVisitButton { get; private set; }


        [JsonProperty]
        public bool ClearCustomerButton { get; private set; }


        [JsonProperty]
        public bool QuickScanButton { get; private set; }


        [JsonProperty]
        public bool CreateOrdersButton { get; private set; }


        [JsonProperty]
        public bool ScanToRedeemAmountButton { get; private set; }


        [JsonProperty]
        public bool ScanToRedeemQuantityButton { get; private set; }


        [JsonProperty]
        public bool CreatePickups { get; private set; }


        /// <summary>
        /// The only three-state setting. It is null when the "ConfigureButton" setting is missing
        /// or is not text bool.TryParse accepts, so an unset value can be told apart from an
        /// explicit false. FromDefaults sets it true.
        /// </summary>
        [JsonProperty]
        public bool? ConfigureButton { get; private set; }


        /// <summary>
        /// This and the four button flags after it depend only on whether the capability key is
        /// present. FromDefaults sets all five true.
        /// </summary>
        [JsonProperty]
        public bool StatusWindow { get; private set; }


        [JsonProperty]
        public bool CardTenderButton { get; private set; }


        [JsonProperty]
        public bool LoyaltyTenderButton { get; private set; }


        [JsonProperty]
        public bool TransactionOptionsButton { get; private set; }


        [JsonProperty]
        public bool CalculateCartButton { get; private set; }


        /// <summary>
        /// These three flags also depend only on whether the capability key is present, and
        /// FromDefaults sets all three false.
        /// </summary>
        [JsonProperty]
        public bool AddressValidationSupported { get; private set; }


        [JsonProperty]
        public bool AddressValidationCustomerDefault { get; private set; }


        [JsonProperty]
        public bool AddressValidationShippingDefault { get; private set; }


        /// <summary>
        /// True when the "OverrideAddressValidation" permission's set contains "Manager". The
        /// cashier and quick-signup override flags follow the same pattern with their own role and
        /// code.
        /// </summary>
        [JsonProperty]
        public bool ManagerOverrideAddressValidation { get; private set; }


        [JsonProperty]
        public bool CashierOverrideAddressValidation { get; private set; }


        [JsonProperty]
        public bool ManagerOverrideQuickSignup { get; private set; }


        [JsonProperty]
        public bool CashierOverrideQuickSignup { get; private set; }


        /// <summary>
        /// The Manager entry of the "ComplianceOverride" permission's level map, or that
        /// permission's Default when the map has no Manager entry. FromDefaults uses 4 for managers
        /// and 3 for cashiers.
        /// </summary>
        [JsonProperty]
        public int ManagerOverrideComplianceLevel { get; private set; }


        [JsonProperty]
        public int CashierOverrideComplianceLevel { get; private set; }


        /// <summary>
        /// Parsed with bool.TryParse, so "True" or " true " counts as true, while "1" or "yes"
        /// falls back to false. The other plain bool settings behave the same way.
        /// </summary>
        [JsonProperty]
        public bool VATEnabled { get; private set; }


        [JsonProperty]
        public bool DiscountWebExchangeTransaction { get; private set; }


        /// <summary>
        /// Read from the snippet setting EnableAutoCustomerSelection, not from the string Settings
        /// like its neighbours. RequireCustomerOnTransaction likewise reads
        /// RequireCustomerSelection. Both are false without snippet settings.
        /// </summary>
        [JsonProperty]
        public bool FindCustomerOnInitializeTransaction { get; private set; }


        [JsonProperty]
        public bool RequireBirthDate { get; private set; }


        [JsonProperty]
        public bool RequireCustomerOnTransaction { get; private set; }


        [JsonProperty]
        public bool HideCalculationResults { get; private set; }


        [JsonProperty]
        public bool DisableAutoCalc { get; private set; }


        /// <summary>
        /// FromProfile leaves this null when the setting is absent, while FromDefaults supplies
        /// "GIFTCARD". The increment code and both tender names follow the same pattern.
        /// </summary>
        [JsonProperty]
        public string GiftCardActivateLookupCode { get; private set; }


        [JsonProperty]
        public string GiftCardIncrementLookupCode { get; private set; }


        [JsonProperty]
        public string GiftCardTenderName { get; private set; }


        [JsonProperty]
        public string LoyaltyTenderName { get; private set; }


        /// <summary>
        /// FromProfile prefers the profile's ShippingAllocationCode and uses the
        /// "ShipServiceLookupCode" setting only when that code is null, empty or whitespace. For
        /// example, an allocation code of "  " with a setting of "SHIP" gives "SHIP".
        /// SalesTaxLookupCode chooses between SalesTaxAllocationCode and its setting in the same
        /// way.
        /// </summary>
        [JsonProperty]
        public string ShipServiceLookupCode { get; private set; }


        [JsonProperty]
        public string SalesTaxLookupCode { get; private set; }


        /// <summary>
        /// Plain string settings with no fallback in FromProfile, so a missing key leaves them
        /// null.
        /// </summary>
        [JsonProperty]
        public string ShipTaxChangeReasonCode { get; private set; }


        [JsonProperty]
        public string ReturnTaxChangeReasonCode { get; private set; }


        /// <summary>
        /// Unlike the other bool settings, this and SetGlobalCustomerFlag default to true when the
        /// setting is missing or unparsable.
        /// </summary>
        [JsonProperty]
        public bool CustomersAreGlobal { get; private set; }


        [JsonProperty]
        public bool SetGlobalCustomerFlag { get; private set; }


        /// <summary>
        /// An integer setting; missing or non-numeric text gives 0.
        /// </summary>
        [JsonProperty]
        public int SendDigitalReceipts { get; private set; }


        /// <summary>
        /// The session-variable numbers all default to 0 in FromProfile. FromDefaults instead uses
        /// 2 for points and 3 for currency and leaves the rest at 0.
        /// </summary>
        [JsonProperty]
        public int PointsSessionVariable { get; private set; }


        [JsonProperty]
        public int CurrencySessionVariable { get; private set; }


        [JsonProperty]
        public int TaxSessionVariable { get; private set; }


        [JsonProperty]
        public int ShippingSessionVariable { get; private set; }


        [JsonProperty]
        public int CouponCodeSessionVariable { get; private set; }


        [JsonProperty]
        public int ReceiptMessageSessionVariable { get; private set; }


        /// <summary>
        /// Both delays are read as integers with 0 as the fallback in FromProfile, while
        /// FromDefaults sets the bypass delay to 8.
        /// </summary>
        [JsonProperty]
        public int DelayCalcDialogInSeconds { get; private set; }


        [JsonProperty]
        public int DelayBypassCalculationInSeconds { get; private set; }


        [JsonProperty]
        public Channel DefaultChannel { get; private set; }


        /// <summary>
        /// The code of the profile's state, or an empty string when the state or its code is null,
        /// so neither factory leaves it null.
        /// </summary>
        [JsonProperty]
        public String DefaultState { get; private set; }


        /// <summary>
        /// An empty string when the profile has no country, so neither factory leaves it null.
        /// </summary>
        [JsonProperty]
        public String DefaultCountry { get; private set; }


        [JsonProperty]
        public Engagements.EngagementType DefaultEngagementType { get; private set; }


        [JsonProperty]
        public CustomerType DefaultCustomerType { get; private set; }


        [JsonProperty]
        public PriceLevel DefaultPriceLevel { get; private set; }


        /// <summary>
        /// FromDefaults enables and requires the same four fields, first and last name, mobile
        /// phone and email address, for both quick signup and quick edit.
        /// </summary>
        [JsonProperty]
        public ISet<String> QuickSignupEnabledFields { get; private set; }


        [JsonProperty]
        public ISet<String> QuickSignupRequiredFields { get; private set; }


        [JsonProperty]
        public ISet<String> QuickEditEnabledFields { get; private set; }


        [JsonProperty]
        public ISet<String> QuickEditRequiredFields { get; private set; }


        /// <summary>
        /// FromProfile takes this list and CustomerSearchColumns directly from the snippet
        /// settings. FromDefaults lists seven purchase-history columns and five search columns.
        /// </summary>
        [JsonProperty]
        public IList<String> PurchaseHistoryColumns { get; private set; }


        [JsonProperty]
        public IList<String> CustomerSearchColumns { get; private set; }


        [JsonProperty]
        public IList<String> CustomerViewSections { get; private set; }


        /// <summary>
        /// Built from the profile's "ExcludedItems" ordered list, falling back to
        /// DeviceProfileCapabilityOrderedList.Empty when that list is absent. Each field code is
        /// lowercased before insertion, so duplicates that differ only in case collapse; for
        /// example, "Gift" and "GIFT" become one entry, "gift". The set uses the default
        /// case-sensitive comparer, so lookups against a profile-built set must use lowercase
        /// codes.
        /// </summary>
        [JsonProperty]
        public HashSet<String> ExcludedItems { get; private set; }


        /// <summary>
        /// FromProfile overwrites these initializer values with the setting, or with the same text
        /// when the setting is missing. Only null triggers the fallback, so an entry with an empty
        /// value gives an empty label. LoyaltyCurrencyLabel is read from the
        /// "LoyaltyPointsCurrency" key.
        /// </summary>
        [JsonProperty]
        public string LoyaltyPointsLabel { get; private set; } = "Loyalty Points";


        [JsonProperty]
        public string LoyaltyCurrencyLabel { get; private set; } = "Loyalty Currency";


        [JsonProperty]
        public string Referral1Label { get; private set; } = "Referral 1";


        [JsonProperty]
        public string Referral2Label { get; private set; } = "Referral 2";


        [JsonProperty]
        public string ParentAccountLabel { get; private set; } = "Parent Account";


        /// <summary>
        /// This property carries no [JsonProperty], so Json.NET's default rules apply to it. It is
        /// written because its getter is public, but when reading, its private setter is not used.
        /// </summary>
        public FindCustomerSettings FindCustomerOptions { get; private set; }


        /// <summary>
        /// Looks up a named string setting and parses it. A missing entry yields null, which
        /// int.TryParse rejects, so the result is 0.
        /// </summary>
        private static int GetIntSetting(DeviceProfile profile, string settingName) => SettingAsInt(profile.Settings.TryGetValue(settingName)?.Value);


        /// <summary>
        /// Returns the parsed value or defaultValue. No caller here passes a default, so any
        /// failure yields 0. For example, "15" gives 15, while "1.5", "" or a number beyond the
        /// Int32 range gives 0.
        /// </summary>
        private static int SettingAsInt(string setting, int defaultValue = 0)
        {
            if (!int.TryParse(setting, out var value))
            {
                return defaultValue;
            }

            return value;
        }


        /// <summary>
        /// Used only for ConfigureButton. It keeps null as the fallback so the result can show that
        /// nothing was configured.
        /// </summary>
        private static bool? GetNullableBoolSetting(DeviceProfile profile, string settingName, bool? defaultValue = null) => SettingAsNullableBool(profile.Settings.TryGetValue(settingName)?.Value, defaultValue);


        private static bool? SettingAsNullableBool(string setting, bool? defaultValue = null)
        {
            if (!bool.TryParse(setting, out var value))
            {
                return defaultValue;
            }

            return value;
        }


        /// <summary>
        /// The same lookup as GetNullableBoolSetting but with a plain bool. The caller's default
        /// applies when the setting is missing or is not "true" or "false" text.
        /// </summary>
        private static bool GetBoolSetting(DeviceProfile profile, string settingName, bool defaultValue = false) => SettingAsBool(profile.Settings.TryGetValue(settingName)?.Value, defaultValue);


        private static bool SettingAsBool(string setting, bool defaultValue = false)
        {
            if (!bool.TryParse(setting, out var value))
            {
                return defaultValue;
            }

            return value;
        }


        /// <summary>
        /// Looks up the permission by code and substitutes DeviceProfilePermission.Empty when the
        /// profile has no entry. It then checks whether the permission set names the "Manager"
        /// role.
        /// </summary>
        private static bool IsManagerPermitted(DeviceProfile profile, string code)
        {
            var permission = profile.Permissions.TryGetValue(code, DeviceProfilePermission.Empty);
            return permission.PermissionSet.Contains("Manager");
        }


        /// <summary>
        /// Mirrors IsManagerPermitted for the "Cashier" role.
        /// </summary>
        private static bool IsCashierPermitted(DeviceProfile profile, string code)
        {
            var permission = profile.Permissions.TryGetValue(code, DeviceProfilePermission.Empty);
            return permission.PermissionSet.Contains("Cashier");
        }


        /// <summary>
        /// Falls back twice: to DeviceProfilePermissionLevel.Empty when the code is missing, then
        /// to that entry's Default when it has no "Manager" level.
        /// </summary>
        private static int GetManagerPermissionLevel(DeviceProfile profile, string code)
        {
            var permission = profile.PermissionLevels.TryGetValue(code, DeviceProfilePermissionLevel.Empty);
            return permission.PermissionLevels.TryGetValue("Manager", permission.Default);
        }


        /// <summary>
        /// Mirrors GetManagerPermissionLevel for the "Cashier" role.
        /// </summary>
        private static int GetCashierPermissionLevel(DeviceProfile profile, string code)
        {
            var permission = profile.PermissionLevels.TryGetValue(code, DeviceProfilePermissionLevel.Empty);
            return permission.PermissionLevels.TryGetValue("Cashier", permission.Default);
        }


        /// <summary>
        /// Builds settings from fixed values without a profile. Each call creates new sets, lists
        /// and placeholder objects, so callers never share them. Several values differ from what
        /// FromProfile gives for a profile lacking the matching keys. For example, GiftEnabled,
        /// StatusWindow and the tender buttons are true here but false there.
        /// </summary>
        public static DeviceSettings FromDefaults()
        {
            // The default excluded items are the same two codes used as the default ship-service
            // and sales-tax lookup codes. The default find-customer options combine QuickSignup
            // and ViewCustomer.
            return new DeviceSettings
            {
                LegacyUrl = null,

                GiftEnabled = true,

                ManagerFindCoupons = true,
                CashierFindCoupons = true,

                FindCustomerButton = true,
                MultStoreReturnButton = false,
                CheckInventoryButton = false,
                QuickSignupButton = true,
                QuickEditButton = true,
                CustomerDetailButton = true,
                ApplyCouponButton = false,
                CardBalanceButton = false,
                RecordVisitButton = false,
                ClearCustomerButton = true,
                QuickScanButton = false,
                CreateOrdersButton = false,
                CreatePickups = false,
                ScanToRedeemAmountButton = false,
                ScanToRedeemQuantityButton = false,
                ConfigureButton = true,

                StatusWindow = true,
                CardTenderButton = true,
                LoyaltyTenderButton = true,
                TransactionOptionsButton = true,
                CalculateCartButton = true,

                AddressValidationSupported = false,
                AddressValidationCustomerDefault = false,
                AddressValidationShippingDefault = false,

                ManagerOverrideAddressValidation = true,
                CashierOverrideAddressValidation = false,

                ManagerOverrideQuickSignup = true,
                CashierOverrideQuickSignup = false,

                ManagerOverrideComplianceLevel = 4,
                CashierOverrideComplianceLevel = 3,

                VATEnabled = false,
                DiscountWebExchangeTransaction = false,
                FindCustomerOnInitializeTransaction = false,
                RequireBirthDate = false,
                RequireCustomerOnTransaction = false,
                HideCalculationResults = false,
                DisableAutoCalc = false,

                GiftCardActivateLookupCode = "GIFTCARD",
                GiftCardIncrementLookupCode = "GIFTCARDINC",
                GiftCardTenderName = "Gift Card",
                LoyaltyTenderName = "Loyalty Program",

                ShipServiceLookupCode = "POS.ShippingService",
                SalesTaxLookupCode = "POS.SalesTax",

                ShipTaxChangeReasonCode = "SHIPTAX",
                ReturnTaxChangeReasonCode = "RETURNTAX",

                CustomersAreGlobal = true,
                SetGlobalCustomerFlag = true,
                SendDigitalReceipts = 0,

                PointsSessionVariable = 2,
                CurrencySessionVariable = 3,
                TaxSessionVariable = 0,
                ShippingSessionVariable = 0,
                CouponCodeSessionVariable = 0,
                ReceiptMessageSessionVariable = 0,

                DelayCalcDialogInSeconds = 0,
                DelayBypassCalculationInSeconds = 8,

                DefaultChannel = new Channel { Code = "<Unknown>", Name = "<Unknown>" },
                DefaultState = "",
                DefaultCountry = "",
                DefaultEngagementType = new Engagements.EngagementType(),
                DefaultCustomerType = new CustomerType { Code = "<Unknown>", Name = "<Unknown>" },
                DefaultPriceLevel = new PriceLevel { Code = "<Unknown>", Name = "<Unknown>" },

                QuickSignupEnabledFields = new HashSet<String> { "FirstName", "LastName", "MobilePhone", "EmailAddress" },
                QuickSignupRequiredFields = new HashSet<String> { "FirstName", "LastName", "MobilePhone", "EmailAddress" },
                QuickEditEnabledFields = new HashSet<String> { "FirstName", "LastName", "MobilePhone", "EmailAddress" },
                QuickEditRequiredFields = new HashSet<String> { "FirstName", "LastName", "MobilePhone", "EmailAddress" },
                PurchaseHistoryColumns = new List<String> { "Date", "Store", "ReferenceNumber", "LookupCode", "Description", "Price", "Quantity" },
                CustomerSearchColumns = new List<String> { "AccountNumber", "FirstName", "LastName", "Company", "PhoneNumber" },
                CustomerViewSections = new List<String> { "CustomerSummary", "ShippingAddresses", "Notes", "SubscriberGroups", "Clubs", "PickupOrders", "AwardedCoupons", "FrequentBuyerBalances", "PurchaseHistory", "Visits" },
                ExcludedItems = new HashSet<String> { "POS.ShippingService", "POS.SalesTax" },

                LoyaltyPointsLabel = "Loyalty Points",
                LoyaltyCurrencyLabel = "Loyalty Currency",

                Referral1Label = "Referral 1",
                Referral2Label = "Referral 2",
                ParentAccountLabel = "Parent Account",
                FindCustomerOptions = FindCustomerSettings.QuickSignup | FindCustomerSettings.ViewCustomer
            };
        }
    }
}
