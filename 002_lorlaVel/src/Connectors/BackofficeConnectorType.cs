/*
 * Kinds of back-office connector; ten is set apart for external ones.
 */
namespace lorlaVel.Connectors
{
    public enum BackofficeConnectorType
    {
        None = 0,
        GridDataSyncConnector = 1,
        GridDatabaseConnector = 2,
        GridFileConnector = 3,

        ExternalBackofficeConnector = 10,
    }
}
