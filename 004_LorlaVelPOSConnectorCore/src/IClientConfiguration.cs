/*
 * Exposes two read-only client settings: a login domain and an access key.
 */
namespace LorlaVel.POSConnector.Core
{
    public interface IClientConfiguration
    {
        string LoginDomain { get; }
        string AccessKey { get; }
    }
}
