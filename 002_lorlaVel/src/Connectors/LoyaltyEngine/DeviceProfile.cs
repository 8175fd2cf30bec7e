/*
 * The device profile that SystemResource.GetDeviceProfileAsync returns. It holds named
 * capabilities and settings, ordered field lists, role permissions and numeric permission levels,
 * each in a dictionary keyed by name, plus defaults and the POS snippet options. Every dictionary
 * and list starts empty, while the snippet settings and the default fields start null. Three of
 * the types offer a shared Empty instance with nothing in it.
 */
using System.Collections.Generic;
using lorlaVel.Connectors.LoyaltyEngine.Engagements;

namespace lorlaVel.Connectors.LoyaltyEngine
{
    /// <summary>
    /// How the service configures one device: capabilities switched on, named settings,
    /// permissions by role, defaults and the POS snippet options.
    /// </summary>
    public class DeviceProfile
    {
        public string DeviceCode { get; set; }
        public string StoreCode { get; set; }
        public string LegacyUrl { get; set; }
        /// <summary>
        /// Maps a name to a string value, unlike POSSnippetSettings.Capabilities, which is only a
        /// list of names.
        /// </summary>
        public Dictionary<string, string> Capabilities { get; set; } = new Dictionary<string, string>();
        public Dictionary<string, DeviceProfileSetting> Settings { get; set; } = new Dictionary<string, DeviceProfileSetting>();
        public Dictionary<string, DeviceProfileCapabilityOrderedList> CapabilityOrderedLists { get; set; } = new Dictionary<string, DeviceProfileCapabilityOrderedList>();
        public Dictionary<string, DeviceProfilePermission> Permissions { get; set; } = new Dictionary<string, DeviceProfilePermission>();
        public Dictionary<string, DeviceProfilePermissionLevel> PermissionLevels { get; set; } = new Dictionary<string, DeviceProfilePermissionLevel>();
        public POSSnippetSettings POSSnippetSettings { get; set; }
        public Channel DefaultChannel { get; set; }
        /// <summary>
        /// Uses the State type from the reference data, so it carries the CountryUid of its
        /// country.
        /// </summary>
        public State DefaultState { get; set; }
        public string DefaultCountry { get; set; }
        public EngagementType DefaultEngagementType { get; set; }
        public CustomerType DefaultCustomerType { get; set; }
        public PriceLevel DefaultPriceLevel { get; set; }
        public string ShippingAllocationCode { get; set; }
        public string SalesTaxAllocationCode { get; set; }
    }

    public class DeviceProfileSetting
    {
        public string Value { get; set; }
    }

    public class DeviceProfileCapabilityOrderedList
    {
        /// <summary>
        /// A single instance shared by every reader, so adding to its Fields list changes what all
        /// of them see.
        /// </summary>
        public static readonly DeviceProfileCapabilityOrderedList Empty = new DeviceProfileCapabilityOrderedList();

        public IList<DeviceProfileField> Fields { get; set; } = new List<DeviceProfileField>();
    }

    public class DeviceProfileField
    {
        public string Code { get; set; }
    }

    public class DeviceProfilePermission
    {
        /// <summary>
        /// Shared in the same way as DeviceProfileCapabilityOrderedList.Empty: its PermissionSet
        /// starts empty and is one list for all holders.
        /// </summary>
        public static readonly DeviceProfilePermission Empty = new DeviceProfilePermission();

        /// <summary>
        /// The roles holding the permission, such as "Manager" or "Cashier".
        /// </summary>
        public IList<string> PermissionSet { get; set; } = new List<string>();
    }

    public class DeviceProfilePermissionLevel
    {
        public static readonly DeviceProfilePermissionLevel Empty = new DeviceProfilePermissionLevel();

        /// <summary>
        /// Integer levels by name, with a separate Default number kept beside them.
        /// </summary>
        public Dictionary<string, int> PermissionLevels { get; set; } = new Dictionary<string, int>();
        public int Default { get; set; }
    }

    public class POSSnippetSettings
    {
        public IList<string> Capabilities { get; set; } = new List<string>();
        /// <summary>
        /// Starts as an empty settings object, unlike POSSnippetSettings itself on the profile,
        /// which starts null.
        /// </summary>
        public CouponLookupSettings CouponLookup { get; set; } = new CouponLookupSettings();
        public bool EnableAutoCustomerSelection { get; set; }
        public bool RequireCustomerSelection { get; set; }
        public IList<string> PurchaseHistoryColumns { get; set; } = new List<string>();
        public IList<string> CustomerSearchColumns { get; set; } = new List<string>();
        public IList<string> CustomerViewSections { get; set; } = new List<string>();
        public IList<string> FindCustomerOptions { get; set; } = new List<string>();
    }

    public class CouponLookupSettings
    {
        public IList<string> Roles { get; set; } = new List<string>();
    }
}
