/*
 * Command for an application provisioning session; it adds nothing to ProvisionSessionCommand.
 */
using lorlaVel.Entities;
using Newtonsoft.Json;
using System.Dynamic;

namespace lorlaVel.Connectors
{
    public class ProvisionApplicationSessionCommand : ProvisionSessionCommand
    {
        public ProvisionApplicationSessionCommand()
        {
        }
    }
}
