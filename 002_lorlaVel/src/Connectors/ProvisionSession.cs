/*
 * Result of a provisioning request, returned by every ProvisioningService method. It extends
 * ProvisionSessionCommand, so it carries the request fields plus the session key, snippet URL,
 * store, device and org unit details, credentials and the ServiceUrls assigned to the session.
 */
using System;

namespace lorlaVel.Connectors
{
    public class ProvisionSession : ProvisionSessionCommand
    {
        /// <summary>
        /// Key that GetProvisionSessionAsync takes to read this session back.
        /// </summary>
        public string ProvisionSessionKey { get; set; }
        public string ProvisionSnippetUrl { get; set; }
        public Guid ConnectorUid { get; set; }
        public string LoginDomain { get; set; }
        public string StoreCode { get; set; }
        public string StoreName { get; set; }
        public string DeviceCode { get; set; }
        public string DeviceName { get; set; }
        public string OrgUnitCode { get; set; }
        public string OrgUnitName { get; set; }
        public bool ProvisionService { get; set; }
        public bool ProvisionStore { get; set; }
        public bool ProvisionDevice { get; set; }
        public string ApiKey { get; set; }
        public string AccessKey { get; set; }
        public Guid? ClientUid { get; set; }
        public Guid? ServiceUid { get; set; }

        public ServiceUrls ServiceUrls { get; set; }
    }
}
