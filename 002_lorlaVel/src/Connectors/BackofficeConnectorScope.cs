/*
 * Level at which a back-office connector applies, from device to client.
 */
namespace lorlaVel.Connectors
{
    public enum BackofficeConnectorScope
    {
        Device = 0,
        Store = 1,
        OrgUnit = 2,
        Client = 3
    }
}
