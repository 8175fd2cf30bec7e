/*
 * Base of the session provisioning commands, holding the connector key, API key, staging flag,
 * partner, edition and free-form settings.
 */
using lorlaVel.Entities;
using Newtonsoft.Json;
using System.Dynamic;

namespace lorlaVel.Connectors
{
    public abstract class ProvisionSessionCommand : lorlaVelCommand
    {
        public ProvisionSessionCommand()
        {
            // Starting as an ExpandoObject means callers can add members to CustomSettings without
            // creating it first.
            CustomSettings = new ExpandoObject();
        }

        public string ConnectorKey { get; set; }
        public string ApplicationApiKey { get; set; }
        public bool UseStagingServiceUrl { get; set; }
        public string ReferralPartnerCode { get; set; }
        public string EditionProductCode { get; set; }
        public dynamic CustomSettings { get; set; }
    }
}
