/*
 * Which side is master in a sync, including both sides and transaction.
 */
using Newtonsoft.Json;

namespace lorlaVel
{
    public enum SyncMaster
    {
        None = 0,
        lorlaVel = 1,
        External = 2,
        Both = 3,
        Transaction = 4
    }
}
