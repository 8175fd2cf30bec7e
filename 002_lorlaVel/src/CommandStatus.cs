/*
 * Lifecycle states of a command, including in-progress and reversed outcomes.
 */
using Newtonsoft.Json;

namespace lorlaVel
{
    public enum CommandStatus
    {
        Pending = 0,
        Succeeded = 1,
        Failed = 2,
        Reversed = 3,
        Processing = 4
    }

}
