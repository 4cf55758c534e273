using System;
using System.Collections.Concurrent;
using System.Net;
using System.Net.Sockets;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.CommBase.AVL;
using Cydatro.AVLS.GHost.Connection;
using Xunit;

namespace GHost.Tests.CommBase
{
    public class TransportTests
    {
        internal static int FreePort()
        {
            TcpListener l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        // Jobs 1 and 2: an AVL server hands the client's bytes up with the connection, the
        // connection center finds it, and the reply sent to it reaches the client.
        [Theory]
        [InlineData(EConnectionType.tcp)]
        [InlineData(EConnectionType.udp)]
        public void ServerHandsUpConnectionAndRepliesToClient(EConnectionType type)
        {
            int port = FreePort();
            TCommBaseServer server;
            TCommBaseClient client;
            if (type == EConnectionType.tcp)
            {
                server = new TCommBaseServer_TCP_AVL();
                server.HostSet(new THostSetting_TCP(IPAddress.Loopback, port));
                client = new TCommBaseClient_TCP_AVL();
            }
            else
            {
                server = new TCommBaseServer_UDP_AVL();
                server.HostSet(new THostSetting_UDP(IPAddress.Loopback, port));
                client = new TCommBaseClient_UDP_AVL();
            }
            TConnectionCenter center = new TConnectionCenter();
            BlockingCollection<Tuple<byte[], TConnection>> atServer = new BlockingCollection<Tuple<byte[], TConnection>>();
            BlockingCollection<byte[]> atClient = new BlockingCollection<byte[]>();
            ((ICommBase_AVL)server).DataReceiveHandler = (msg, conn) => { center.AddConnection(conn); atServer.Add(Tuple.Create(msg, conn)); };
            ((ICommBase_AVL)server).DataErrorHandler = (ex, conn) => { };
            ((ICommBase_AVL)client).DataReceiveHandler = (msg, conn) => atClient.Add(msg);
            ((ICommBase_AVL)client).DataErrorHandler = (ex, conn) => { };
            try
            {
                Assert.True(server.OpenPort());
                Assert.True(client.Connect(IPAddress.Loopback, port));
                Assert.True(client.CommandSend(new byte[] { 1, 2, 3 }));

                Tuple<byte[], TConnection> got;
                Assert.True(atServer.TryTake(out got, 5000));
                Assert.Equal(new byte[] { 1, 2, 3 }, got.Item1);
                Assert.Equal(type, got.Item2.ConnectType);
                TConnectionInfo info = got.Item2.ConnectionInfo;
                TConnection found = center.GetConnection(new TConnectionSearchKey_IPAddress(info.GetIpAddress(), info.GetPort()));
                Assert.Same(got.Item2, found);

                object peer = type == EConnectionType.tcp
                    ? (object)((TConnectionInfo_TCP)found.ConnectionInfo).WorkSocket
                    : ((TConnectionInfo_UDP)found.ConnectionInfo).ReceivePoint;
                Assert.True(server.CommandSend(new byte[] { 9, 8 }, peer));
                byte[] reply;
                Assert.True(atClient.TryTake(out reply, 5000));
                Assert.Equal(new byte[] { 9, 8 }, reply);
            }
            finally
            {
                client.Disconnect();
                server.ClosePort();
            }
        }
    }
}
