/*
 * Command for a plugin provisioning session; it only inherits shared fields.
 */
namespace lorlaVel.Connectors
{
    public class ProvisionPluginSessionCommand : ProvisionSessionCommand
    {
        public ProvisionPluginSessionCommand()
        {
        }
    }
}
