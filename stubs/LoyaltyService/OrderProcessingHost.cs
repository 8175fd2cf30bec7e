// Stand-in for the hosted order-processing WCF service (see README): hosts the contract
// LorlaVel.VSFramework.OrderProcessing.IOrderProcessing with basicHttpBinding on 127.0.0.1 at
// {baseUrl}WS14/OrderProcessing.svc, over state held in memory (OrderProcessingState).
using System;
using System.ServiceModel;
using LorlaVel.VSFramework.OrderProcessing;
using OP = LorlaVel.VSFramework.OrderProcessing;

namespace LoyaltyService
{
    public static class OrderProcessingHost
    {
        /// <summary>
        /// Starts the service at baseUrl + "WS14/OrderProcessing.svc", seeded from the "OrderProcessing"
        /// and "Devices" sections of the seed file, sharing its customers with the loyalty engine's state when
        /// given; disposing the result stops it.
        /// </summary>
        public static IDisposable Start(string baseUrl, string seedFile = null, LoyaltyState loyalty = null)
        {
            var address = new Uri(new Uri(baseUrl), "WS14/OrderProcessing.svc");
            var service = new OrderProcessingStandIn(OrderProcessingState.Load(seedFile));
            if (loyalty != null)
                service.ShareCustomersWith(loyalty);
            var host = new ServiceHost(service, address);
            var binding = new BasicHttpBinding { MaxReceivedMessageSize = int.MaxValue };
            host.AddServiceEndpoint(typeof(IOrderProcessing), binding, "");
            host.Open();
            return new Stopper(host);
        }

        private sealed class Stopper : IDisposable
        {
            private readonly ServiceHost _host;

            public Stopper(ServiceHost host)
            {
                _host = host;
            }

            public void Dispose()
            {
                try
                {
                    _host.Close();
                }
                catch (Exception)
                {
                    _host.Abort();
                }
            }
        }
    }
}
