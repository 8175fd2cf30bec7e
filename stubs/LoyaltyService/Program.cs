// Stand-in for the hosted lorlaVel loyalty services (see README): domain, grid, loyalty engine,
// payment and logging REST APIs on 127.0.0.1, state in memory from a seed file and what clients send.
using System;
using System.Threading;

namespace LoyaltyService
{
    public static class Program
    {
        /// <summary>
        /// LoyaltyService.exe --port 5080 [--seed file.json]
        /// </summary>
        public static void Main(string[] args)
        {
            int port = 5080;
            string seed = null;
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--seed") seed = args[++i];
            }

            // Run as the exe, each call served is printed (see LoyaltyServer); in-process hosts stay quiet.
            using (Start(port, seed, Console.Out))
            {
                Console.WriteLine("Loyalty services on http://127.0.0.1:{0}/, order processing on port {1}", port, port + 1);
                new ManualResetEvent(false).WaitOne();
            }
        }

        /// <summary>
        /// Starts the REST services on the port and the order-processing service on the next one; with
        /// a log, the REST calls served are written to it.
        /// </summary>
        public static IDisposable Start(int port, string seedFile, System.IO.TextWriter log = null)
        {
            var state = LoyaltyState.Load(seedFile, "http://127.0.0.1:" + port + "/");
            var server = new LoyaltyServer(state, log);
            server.Start();
            var orderProcessing = OrderProcessingHost.Start("http://127.0.0.1:" + (port + 1) + "/", seedFile, state);
            return new Servers(server, orderProcessing);
        }

        private class Servers : IDisposable
        {
            private readonly IDisposable[] _servers;

            public Servers(params IDisposable[] servers)
            {
                _servers = servers;
            }

            public void Dispose()
            {
                foreach (var server in _servers)
                    server.Dispose();
            }
        }
    }
}
