using System;

namespace lorlaVel.Connectors
{
    /// <summary>
    /// The REST routes the SDK clients call, relative to each service's base URL, in one place so
    /// the services and the clients agree. "{0}", "{1}" take ids in the order the methods name.
    /// </summary>
    public static class ServiceRoutes
    {
        // Domain service
        public const string ProvisionSessions = "api/v4/ServiceProvisioning/Sessions/";
        public const string ServiceUrls = "api/v4/Domains/{0}/ServiceUrls";

        // Grid
        public const string AccessKeys = "api/v1/KeyDispenser/AccessKeys";
        public const string CustomerShippingAddresses = "api/v1/Customers/{0}/ShippingAddresses";
        public const string CustomerProductBalances = "api/v1/Customers/{0}/FrequentBuyerPrograms/{1}/Products";
        public const string InventoryLocations = "api/v1/InventoryLocations";

        // Loyalty engine
        public const string SystemSession = "api/v1/System/Session";
        public const string SystemDeviceProfile = "api/v1/System/DeviceProfile";
        public const string SystemChannels = "api/v1/System/Channels";
        public const string SystemCountries = "api/v1/System/Countries";
        public const string SystemStates = "api/v1/System/Countries/{0}/States";
        public const string CartCalculate = "api/v1/Carts/Calculate";
        public const string CartApprove = "api/v1/Carts/Approve";
        public const string CartCommit = "api/v1/Carts/Commit";
        public const string CartAddRuleExclusions = "api/v1/Carts/RuleExclusions/Add";
        public const string CartRemoveRuleExclusions = "api/v1/Carts/RuleExclusions/Remove";
        public const string CartAddCoupons = "api/v1/Carts/Coupons/Add";
        public const string Cart = "api/v1/Carts/{0}";
        public const string CartCustomer = "api/v1/Carts/{0}/Customer";
        public const string Customer = "api/v1/Customers/{0}";
        public const string CustomerSave = "api/v1/Customers/Save";
        public const string CustomerSearch = "api/v1/Customers/Search/{0}";

        // Payments
        public const string GiftCardActivate = "api/v1/GiftCards/Activate";
        public const string GiftCardCredit = "api/v1/GiftCards/Credit";
        public const string GiftCardCharge = "api/v1/GiftCards/Charge";
        public const string LoyaltyCredit = "api/v1/LoyaltyAccounts/Credit";
        public const string LoyaltyRedeem = "api/v1/LoyaltyAccounts/Redeem";

        // Logging
        public const string Logs = "api/v1/Logs";

        /// <summary>
        /// Header that carries the device's access key to the grid, loyalty and payment services.
        /// </summary>
        public const string AccessKeyHeader = "X-AccessKey";

        public static string Format(string route, params object[] ids)
        {
            var values = new object[ids.Length];
            for (int i = 0; i < ids.Length; i++)
                values[i] = Uri.EscapeDataString(Convert.ToString(ids[i]));
            return string.Format(route, values);
        }
    }
}
