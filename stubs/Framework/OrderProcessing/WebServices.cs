// Stand-in for the maker's service-client factory (LorlaVel.VSFramework.Base.Services.WebServices):
// builds the order-processing client on basicHttpBinding for the address the caller gives.
using System;
using System.ServiceModel;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.VSFramework.Base.Services
{
    public static class WebServices
    {
        public static OrderProcessingClient GetOrderProcessingClient(EndpointAddress endPoint)
        {
            var binding = new BasicHttpBinding
            {
                MaxReceivedMessageSize = int.MaxValue,
                SendTimeout = TimeSpan.FromMinutes(1),
                ReceiveTimeout = TimeSpan.FromMinutes(1)
            };
            if (endPoint.Uri.Scheme == Uri.UriSchemeHttps)
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
            return new OrderProcessingClient(binding, endPoint);
        }
    }
}
