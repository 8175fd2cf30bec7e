// Stand-in for the hosted order-processing WCF service (see README): hosts the contract on 127.0.0.1.
namespace LoyaltyService
{
    public static class OrderProcessingHost
    {
        public static void Start(string baseUrl)
        {
        }
    }
}
