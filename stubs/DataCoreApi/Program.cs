// Stand-in for the NorletraDataCoreAPI web service: starts it on http://127.0.0.1:4816/ (or the
// port given as the first argument) and serves until the process is ended.
using System;
using System.Threading;

namespace DataCoreApi
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 4816;
            DataCoreApiServer.Start(port);
            Console.WriteLine("NorletraDataCoreAPI stand-in listening on http://127.0.0.1:" + port + "/");
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
