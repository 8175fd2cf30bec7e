// Stand-in for the RMS Store Operations POS host (see README): its commands are added by the COM hooks issue.
namespace RmsPos
{
    public static class Program
    {
        public static void Main(string[] args)
        {
        }
    }
}
