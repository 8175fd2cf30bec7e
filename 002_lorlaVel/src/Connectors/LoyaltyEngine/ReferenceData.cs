/*
 * Reference records the loyalty engine returns from its system routes: channels, countries and the
 * states of one country. Beside them sit the coupon, customer type, price level, engagement type
 * and session shapes, several of which the device profile uses for its defaults. Records link to
 * each other by Uid, as State.CountryUid does to Country.Uid.
 */
using System;

namespace lorlaVel.Connectors.LoyaltyEngine
{
    public class Channel
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public bool IsWeb { get; set; }
    }

    public class Country
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class State
    {
        public Guid Uid { get; set; }
        /// <summary>
        /// Matches the Uid of a Country, the same value GetStatesAsync takes to list that country's
        /// states.
        /// </summary>
        public Guid CountryUid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class Coupon
    {
        public Guid Uid { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class CustomerType
    {
        /// <summary>
        /// Holds only a code and a name, with no Uid, unlike Channel and Country.
        /// </summary>
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public class PriceLevel
    {
        public string Code { get; set; }
        public string Name { get; set; }
    }

    /// <summary>
    /// A loyalty engine session for the device; its Key opens the POS snippet pages.
    /// </summary>
    public class Session
    {
        public string Key { get; set; }
    }
}

namespace lorlaVel.Connectors.LoyaltyEngine.Engagements
{
    public class EngagementType
    {
        public string Code { get; set; }
        public string Name { get; set; }
    }
}
