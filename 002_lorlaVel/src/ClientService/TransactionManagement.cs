namespace lorlaVel.ClientService
{
    /// <summary>
    /// The older transaction client the VB hooks keep a shared field of; nothing calls it.
    /// </summary>
    public class TransactionManagement
    {
    }
}
