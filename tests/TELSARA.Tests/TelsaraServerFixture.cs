using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using TELSARA.Computing;
using Xunit;

// One test class at a time: Mono's configuration, read when the first web request of a process is made, is not safe
// to read from two threads at once, and a failed first read fails every later request of the run.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TELSARA.Tests
{
    /// <summary>Starts stubs/TelsaraServer in-process on 127.0.0.1 with a free port and its shipped seed; stops it at the end.</summary>
    public sealed class TelsaraServerFixture : IDisposable
    {
        public const string Key = "telsara-example-key";
        public const string Secret = "telsara-example-secret";

        private readonly TelsaraServer.Server _server;

        public string Url { get; private set; }

        public TelsaraServerFixture()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Url = "http://127.0.0.1:" + port;
            _server = new TelsaraServer.Server(Url + "/", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.json"));
            _server.Start();
        }

        public HydrogenClient Client(string key = Key)
        {
            return new HydrogenClient(Url, key, Secret);
        }

        public void Dispose()
        {
            _server.Dispose();
        }
    }
}
