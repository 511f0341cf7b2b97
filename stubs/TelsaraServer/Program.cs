// Stand-in for the Hydrogen REST API and the storage service, which cannot be had here.
// Start: TelsaraServer.exe http://127.0.0.1:PORT/ [seed.json]
// The seed file (default: seed.json beside this program) holds what no request can create:
// the known consumer keys and secrets, channels, provisioners and their feeds.
using System;
using System.IO;
using System.Threading;

namespace TelsaraServer
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: TelsaraServer.exe http://127.0.0.1:PORT/ [seed.json]");
                return 2;
            }
            string seed = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.json");
            var server = new Server(args[0], seed);
            server.Start();
            Console.WriteLine("TelsaraServer listening on {0} (seed {1}); stop it with Ctrl+C", server.Prefix, seed);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
