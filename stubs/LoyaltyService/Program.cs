// Stand-in for the hosted lorlaVel loyalty services (see README): its routes are added by the SDK issue.
namespace LoyaltyService
{
    public static class Program
    {
        public static void Main(string[] args)
        {
        }
    }
}
