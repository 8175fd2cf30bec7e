/*
 * Starts one in-process loyalty service for a whole xUnit collection and hands its addresses to
 * the tests. The constructor finds the seed file by walking up from the test output folder, picks
 * a port whose next port is also free, and starts the service on that pair. The URL properties are
 * built from BaseUrl or the second port, and Dispose stops the service when the collection is
 * done.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Xunit;

namespace LorlaVel.Tests
{
    /// <summary>
    /// Runs the loyalty services stand-in in this test process on a free port (REST on Port,
    /// order processing on Port + 1), seeded from Sdk/loyalty-seed.json. Use it with
    /// [Collection(LoyaltyServiceFixture.Collection)] and take the fixture in the constructor.
    /// </summary>
    public class LoyaltyServiceFixture : IDisposable
    {
        public const string Collection = "LoyaltyService";
        public const string LoginDomain = "demo";
        public const string DeviceKey = "DEVICE-0001";
        /// <summary>
        /// The access key the seeded device already holds.
        /// </summary>
        public const string AccessKey = "seeded-access-key";

        private readonly IDisposable _server;

        public LoyaltyServiceFixture()
        {
            SeedFile = FindSeedFile();
            Port = FreePortPair();
            BaseUrl = "http://127.0.0.1:" + Port + "/";
            _server = LoyaltyService.Program.Start(Port, SeedFile);
        }

        public int Port { get; }
        public string BaseUrl { get; }
        public string SeedFile { get; }
        public string LoyaltyEngineUrl => BaseUrl + "le/";
        public string GridUrl => BaseUrl + "grid/";
        public string PaymentUrl => BaseUrl + "payments/";
        public string OrderProcessingUrl => "http://127.0.0.1:" + (Port + 1) + "/WS14/OrderProcessing.svc";

        private static string FindSeedFile()
        {
            // Walks up from the output folder toward the root, so the tests find the seed from any
            // output folder below the one holding tests/LorlaVel.Tests.
            for (var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); dir != null; dir = dir.Parent)
            {
                var candidate = Path.Combine(dir.FullName, "tests", "LorlaVel.Tests", "Sdk", "loyalty-seed.json");
                if (File.Exists(candidate))
                    return candidate;
            }
            throw new FileNotFoundException("tests/LorlaVel.Tests/Sdk/loyalty-seed.json not found above " + AppDomain.CurrentDomain.BaseDirectory);
        }

        private static int FreePortPair()
        {
            for (int attempt = 0; attempt < 20; attempt++)
            {
                // Port 0 lets the system choose a free port; the chosen port is read from
                // LocalEndpoint and released right away for the service to take.
                var probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                var port = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
                // The port above must be free too; a chosen port of 65535 has no next port, so the
                // loop tries again, up to 20 times before throwing.
                if (port < 65535 && IsFree(port + 1))
                    return port;
            }
            throw new InvalidOperationException("No two free ports in a row.");
        }

        private static bool IsFree(int port)
        {
            try
            {
                var probe = new TcpListener(IPAddress.Loopback, port);
                probe.Start();
                probe.Stop();
                return true;
            }
            catch (SocketException)
            {
                return false;
            }
        }

        public void Dispose()
        {
            _server.Dispose();
        }
    }

    /// <summary>
    /// xUnit creates one LoyaltyServiceFixture for every test class in this collection and disposes
    /// it after the last of them.
    /// </summary>
    [CollectionDefinition(LoyaltyServiceFixture.Collection)]
    public class LoyaltyServiceCollection : ICollectionFixture<LoyaltyServiceFixture>
    {
    }
}
