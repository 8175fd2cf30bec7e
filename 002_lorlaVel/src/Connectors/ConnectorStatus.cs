/*
 * Operating states a connector can report, from Ok to Disabled.
 */
using Newtonsoft.Json;

namespace lorlaVel.Connectors
{
    public enum ConnectorStatus
    {
        Ok = 0,
        Busy = 1,   
        QuotaLimit = 2,
        LockedOut = 3,
        Stopped = 4,
        Failed = 5,
        Disabled = 6,
    }
}
