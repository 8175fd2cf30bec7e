/*
 * Status values for a change, from pending to success, retry or failure.
 */
using Newtonsoft.Json;

namespace lorlaVel
{
    public enum ChangeStatus
    {
        Pending = 0,
        Success = 1,
        TransientRetry = 2,
        Failure = 3
    }
}
