/*
 * Holds the base URLs of the services for one login domain as an IEntity with a Uid. GetServiceUrl
 * maps a ServiceType to one of these properties and returns its current value, which is null if it
 * was never set.
 */
using lorlaVel;
using lorlaVel.Entities;
using Newtonsoft.Json;
using System;

namespace lorlaVel.Connectors
{
    public class ServiceUrls : IEntity
    {
        public Guid Uid { get; set; }

        public string LoginDomain { get; set; }

        public string DirectorUrl { get; set; }

        public string POSSnippetsUrl { get; set; }

        public string WebSnippetsUrl { get; set; }

        public string MyMobileLoyaltyUrl { get; set; }

        public string GridApiUrl { get; set; }

        public string LoyaltyEngineApiUrl { get; set; }

        public string EngagementEngineApiUrl { get; set; }

        public string OrderEngineApiUrl { get; set; }

        public string ServiceProviderGatewayApiUrl { get; set; }
        public string WebSnippetsApiUrl { get; set; }

        public string PaymentApiUrl { get; set; }
        public string LoggingApiUrl { get; set; }

        public string DirectorApiUrl { get; set; }

        /// <summary>
        /// Nine service types are mapped. Director gives DirectorUrl, not DirectorApiUrl, and
        /// WebSnippets gives WebSnippetsApiUrl, not WebSnippetsUrl. LoginDomain, WebSnippetsUrl,
        /// PaymentApiUrl, LoggingApiUrl and DirectorApiUrl are reached only through their
        /// properties.
        /// </summary>
        public string GetServiceUrl(ServiceType serviceType)
        {
            switch (serviceType)
            {
                case ServiceType.Director:
                    return DirectorUrl;
                case ServiceType.LoyaltyEngine:
                    return LoyaltyEngineApiUrl;
                case ServiceType.EngagementEngine:
                    return EngagementEngineApiUrl;
                case ServiceType.Grid:
                    return GridApiUrl;
                case ServiceType.POSSnippets:
                    return POSSnippetsUrl;
                case ServiceType.MyMobileLoyalty:
                    return MyMobileLoyaltyUrl;
                case ServiceType.OrderEngine:
                    return OrderEngineApiUrl;
                case ServiceType.WebSnippets:
                    return WebSnippetsApiUrl;
                case ServiceType.ServiceProviderGateway:
                    return ServiceProviderGatewayApiUrl;
                // Any other ServiceType, including an undefined numeric value, throws
                // lorlaVelException with the type filled into the message.
                default:
                    throw new lorlaVelException("Get Url service type '{0}' not supported by this function.", serviceType);
            }
        }
    }
}
