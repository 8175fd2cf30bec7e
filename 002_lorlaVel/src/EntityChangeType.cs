/*
 * Whether an entity change was a modification or a deletion.
 */
using Newtonsoft.Json;

namespace lorlaVel
{
    public enum EntityChangeType
    {
        Modified = 0,
        Deleted = 1
    }
}
