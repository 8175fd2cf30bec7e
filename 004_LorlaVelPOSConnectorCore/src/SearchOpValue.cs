/*
 * String match operations for searches; None, zero, is the default value.
 */
namespace LorlaVel.POSConnector.Core
{
    public enum SearchOpValue
    {
        None = 0,
        StartsWith = 1,
        EndsWith = 2,
        ExactMatch = 3,
        Contains = 4
    }
}
