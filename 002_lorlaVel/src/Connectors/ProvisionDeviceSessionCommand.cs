namespace lorlaVel.Connectors
{
    /// <summary>
    /// Carries no fields of its own; the type only selects the devices route.
    /// </summary>
    public class ProvisionDeviceSessionCommand : ProvisionSessionCommand
    {
        public ProvisionDeviceSessionCommand()
        {
        }
    }
}
