/*
 * An empty class whose only member is a parameterless constructor; it holds no state.
 */
namespace LorlaVel.POSConnector.Core
{
    public class AsyncRegistration
    {
        public AsyncRegistration()
        {
        }
    }
}
