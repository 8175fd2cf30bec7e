/*
 * Holds the connector's configuration as a single global instance built by Initialize, which
 * checks and stores the version text and then calls Load from the Settings base class. Most
 * properties are typed views over a named key: the getter passes the key and a default to GetValue
 * and casts the result, and the setter hands the value to SetValue under the same key. Initialize
 * must run before Current is read, because Current is null until then. VersionInfo and StandardUrl
 * are plain auto-properties, and three properties forward to other properties instead of owning
 * keys.
 */
using System.Collections.Generic;
using LorlaVel.LoyaltyEngine;
using LorlaVel.VSFramework.Base.Configuration;
using LorlaVel.VSFramework.Configuration;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.Core
{
    public class ConnectorSettings : Settings, IClientSettings
    {
        private static ConnectorSettings _instance;
        /// <summary>
        /// Private so that instances come only from Initialize; the base is given the Global
        /// settings level.
        /// </summary>
        private ConnectorSettings(string versionInfo) : base(LorlaVel.VSFramework.Base.Configuration.Settings.Level.Global)
        {
            Guard.NotNullOrWhitespace(versionInfo, "versionInfo", null);
            VersionInfo = versionInfo;
        }

        /// <summary>
        /// Each call builds a new instance and replaces the previous one, so any reference taken
        /// from Current earlier keeps pointing at the old object.
        /// </summary>
        public static void Initialize(string versionInfo)
        {
            _instance = new ConnectorSettings(versionInfo);
            // Load runs after the constructor has set VersionInfo, so the instance already has its
            // version text when loading starts.
            _instance.Load();
        }

        [NonPersistConfiguration]
        public string VersionInfo { get; private set; }

        public static ConnectorSettings Current
        {
            get { return _instance; }
        }

        public string DeviceKey
        {
            // Credential and domain keys default to an empty string, so an unset DeviceKey reads
            // as "" rather than null.
            get { return (string)GetValue("DeviceKey", ""); }
            set { SetValue("DeviceKey", value); }
        }

        public string LoginDomain
        {
            get { return (string)GetValue("LoginDomain", ""); }
            set { SetValue("LoginDomain", value); }
        }

        public string AccessKey
        {
            get { return (string)GetValue("AccessKey", ""); }
            set { SetValue("AccessKey", value); }
        }

        public string LocalEngineUrl      
        {
            // Unlike the credential keys, the URL keys default to null, so an unset LocalEngineUrl
            // or any Override URL reads as null.
            get { return (string)GetValue("LocalEngineUrl", null); }
            set { SetValue("LocalEngineUrl", value); }
        }

        public string OverrideDomainUrl
        {
            get { return (string)GetValue("OverrideDomainUrl", null); }
            set { SetValue("OverrideDomainUrl", value); }
        }

        public string OverrideLoyaltyUrl
        {
            get { return (string)GetValue("OverrideLoyaltyUrl", null); }
            set { SetValue("OverrideLoyaltyUrl", value); }
        }

        public string OverrideGridUrl
        {
            get { return (string)GetValue("OverrideGridUrl", null); }
            set { SetValue("OverrideGridUrl", value); }
        }

        public string OverrideOrderUrl
        {
            get { return (string)GetValue("OverrideOrderUrl", null); }
            set { SetValue("OverrideOrderUrl", value); }
        }

        public string OverrideLegacyUrl
        {
            get { return (string)GetValue("OverrideLegacyUrl", null); }
            set { SetValue("OverrideLegacyUrl", value); }
        }

        public string OverridePOSSnippetUrl
        {
            get { return (string)GetValue("OverridePOSSnippetUrl", null); }
            set { SetValue("OverridePOSSnippetUrl", value); }
        }

        public List<string> CustomerQuickSetButtons
        {
            // The default list is created anew on each read, so to store a change, assign a list
            // through the setter, which passes it to SetValue.
            get { return (List<string>)GetValue("CustomerQuickSetButtons", new List<string>()); }
            set { SetValue("CustomerQuickSetButtons", value); }
        }

        public string PartnerLogoUrl
        {
            get { return (string)GetValue("PartnerLogoUrl", null); }
            set { SetValue("PartnerLogoUrl", value); }
        }

        public bool OverrideDisable
        {
            // Flag keys such as this one read false when nothing is stored.
            get { return (bool)GetValue("OverrideDisable", false); }
            set { SetValue("OverrideDisable", value); }
        }

        public string DevicePassword
        {
            get { return (string)GetValue("DevicePassword", ""); }
            set { SetValue("DevicePassword", value); }
        }

        /// <summary>
        /// The order-processing service is reached at StandardUrl unless UseDefaultUrl is off, then
        /// at CustomUrl.
        /// </summary>
        public bool UseDefaultUrl
        {
            // Reads true when nothing is stored.
            get { return (bool)GetValue("UseDefaultUrl", true); }
            set { SetValue("UseDefaultUrl", value); }
        }

        public string CustomUrl
        {
            // Defaults to an empty string, unlike the Override URL keys, which default to null.
            get { return (string)GetValue("CustomUrl", ""); }
            set { SetValue("CustomUrl", value); }
        }

        /// <summary>
        /// The device profile's legacy address (or OverrideLegacyUrl), set by the loyalty client
        /// when it registers.
        /// </summary>
        [NonPersistConfiguration]
        public string StandardUrl { get; set; }

        /// <summary>Other names of DeviceKey and OverrideLoyaltyUrl used by the settings pages.</summary>
        public string DeviceAccessKey
        {
            get { return DeviceKey; }
            set { DeviceKey = value; }
        }

        /// <summary>
        /// Both this and DeviceAccessKey read and write the same "DeviceKey" value, so setting
        /// DeviceAccessKey to "abc" makes LoyaltyDeviceKey and DeviceKey return "abc".
        /// </summary>
        public string LoyaltyDeviceKey
        {
            get { return DeviceKey; }
            set { DeviceKey = value; }
        }

        public string LoyaltyCustomUrl
        {
            // Reads and writes the "OverrideLoyaltyUrl" key, so an unset value reads as null here
            // too.
            get { return OverrideLoyaltyUrl; }
            set { OverrideLoyaltyUrl = value; }
        }

        public bool CashierBypassAddressValidation
        {
            // Cashier and manager each have their own address-validation bypass key, and both read
            // false when nothing is stored.
            get { return (bool)GetValue("CashierBypassAddressValidation", false); }
            set { SetValue("CashierBypassAddressValidation", value); }
        }

        public bool ManagerBypassAddressValidation
        {
            get { return (bool)GetValue("ManagerBypassAddressValidation", false); }
            set { SetValue("ManagerBypassAddressValidation", value); }
        }

        public bool ShowScanToRedeemQuantity
        {
            // The quantity and amount display options are separate keys, and both default to
            // false.
            get { return (bool)GetValue("ShowScanToRedeemQuantity", false); }
            set { SetValue("ShowScanToRedeemQuantity", value); }
        }

        public bool ShowScanToRedeemAmount
        {
            get { return (bool)GetValue("ShowScanToRedeemAmount", false); }
            set { SetValue("ShowScanToRedeemAmount", value); }
        }

        public bool EnableEmailAutoRegistration
        {
            // The auto-registration switch and the cashier and manager override flags are three
            // independent keys, each defaulting to false.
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
