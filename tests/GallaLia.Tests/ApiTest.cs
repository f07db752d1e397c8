using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using DataCoreApi;
using Xunit;
using NetworkInfo = GallaLia.NetworkInfo;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GallaLia.Tests
{
    /// <summary>Each test runs against a NorletraDataCoreAPI stand-in of its own, started on a free loopback port.</summary>
    public abstract class ApiTest : IDisposable
    {
        readonly DataCoreApiServer server;
        protected readonly NetworkInfo Net;

        protected ApiTest()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            server = DataCoreApiServer.Start(port);
            Net = new NetworkInfo { baseUrl = "http://127.0.0.1:" + port + "/", userName = "operator@mail.example", userPassword = "<password>" };
        }

        public void Dispose() => server.Stop();

        /// <summary>Asserts a write's answer is OK and gives the value (the id) it carries.</summary>
        protected static string Ok(Dictionary<string, string> answer)
        {
            Assert.Equal("OK", answer["Result"]);
            return answer["Value"];
        }
    }
}
