// Stand-in for the DbWebQ web server: starts it on 127.0.0.1, or gives a session id for the viewer.
//   DbWebQServer [port]                  serves http://127.0.0.1:<port>/ (default 8080) until it is stopped
//   DbWebQServer -logon user password    logs on to the archive and prints the session id (the viewer's SIDValue)
using System;
using System.Threading;

namespace DbWebQ
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length == 3 && args[0] == "-logon")
            {
                string sid = Server.Logon(args[1], args[2]);
                Console.WriteLine(sid ?? "Logon failed");
                return sid == null ? 1 : 0;
            }
            int port = 8080;
            if (args.Length > 1 || args.Length == 1 && !int.TryParse(args[0], out port))
            {
                Console.WriteLine("Usage: DbWebQServer [port] | -logon user password");
                return 2;
            }
            Server server = new Server(port);
            server.Start();
            Console.WriteLine("DbWebQ server on http://127.0.0.1:" + port + "/, store " + Server.StoreFolder);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
