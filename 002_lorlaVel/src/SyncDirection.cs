/*
 * Sync direction; Both equals Import OR Export, that is 1 OR 2 gives 3.
 */
using Newtonsoft.Json;

namespace lorlaVel
{
    public enum SyncDirection
    {
        None = 0, 
        Import = 1,
        Export = 2,
        Both = 3
    }
}
