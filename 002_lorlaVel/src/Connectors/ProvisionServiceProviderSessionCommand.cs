/*
 * Command for a service provider provisioning session; it only inherits ProvisionSessionCommand
 * fields.
 */
using lorlaVel.Entities;
using Newtonsoft.Json;
using System.Dynamic;

namespace lorlaVel.Connectors
{
    public class ProvisionServiceProviderSessionCommand : ProvisionSessionCommand
    {
        public ProvisionServiceProviderSessionCommand()
        {
        }
    }
}
