/*
 * Checks the raw transports through the AVL handler interface. TCP and UDP servers and clients run
 * over loopback, and SMS and console servers run over a serial link opened by a helper process;
 * SMS error reporting, UDP port conflicts and a UDP client disconnect in a separate Mono shell
 * process are covered too. Each test wires DataReceiveHandler and DataErrorHandler before opening
 * a port, sends bytes, and waits with a timeout on a BlockingCollection filled from transport
 * threads, so a missing hand-up fails instead of hanging. Ports, processes and link files are
 * closed, killed or deleted in finally.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.IO.Ports;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.CommBase.AVL;
using Cydatro.AVLS.GHost.Connection;
using GHost.Tests.Device;
using Xunit;

namespace GHost.Tests.CommBase
{
    public class TransportTests
    {
        /// <summary>
        /// Binds port 0 so the system picks a free loopback port, reads the port back and releases
        /// the listener, leaving the number for a server to bind. DataTransferTests uses it too.
        /// </summary>
        internal static int FreePort()
        {
            TcpListener l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        // An AVL server (built with its host setting) hands the client's bytes up
        // with the connection, the connection center finds it, and the reply sent to it reaches
        // the client.
        [Theory]
        [InlineData(EConnectionType.tcp)]
        [InlineData(EConnectionType.udp)]
        public void ServerHandsUpConnectionAndRepliesToClient(EConnectionType type)
        {
            int port = FreePort();
            TCommBaseServer server;
            TCommBaseClient client;
            // The server gets its host setting in its constructor; the client gets its address
            // only at Connect.
            if (type == EConnectionType.tcp)
            {
                server = new TCommBaseServer_TCP_AVL(new THostSetting_TCP(IPAddress.Loopback, port));
                client = new TCommBaseClient_TCP_AVL();
            }
            else
            {
                server = new TCommBaseServer_UDP_AVL(new THostSetting_UDP(IPAddress.Loopback, port));
                client = new TCommBaseClient_UDP_AVL();
            }
            TConnectionCenter center = new TConnectionCenter();
            BlockingCollection<Tuple<byte[], TConnection>> atServer = new BlockingCollection<Tuple<byte[], TConnection>>();
            BlockingCollection<Tuple<byte[], TConnection>> atClient = new BlockingCollection<Tuple<byte[], TConnection>>();
            ((ICommBase_AVL)server).DataReceiveHandler = (msg, conn) => { center.AddConnection(conn); atServer.Add(Tuple.Create(msg, conn)); };
            ((ICommBase_AVL)server).DataErrorHandler = (ex, conn) => { };
            ((ICommBase_AVL)client).DataReceiveHandler = (msg, conn) => atClient.Add(Tuple.Create(msg, conn));
            // Counted with Interlocked because the handler runs on a transport thread, not the
            // test's.
            int errors = 0;
            ((ICommBase_AVL)client).DataErrorHandler = (ex, conn) => Interlocked.Increment(ref errors);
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
                // Looks the connection up by the sender's IP and port taken from its info.
                // Assert.Same requires the center to return the object that was handed up.
                TConnection found = center.GetConnection(new TConnectionSearchKey_IPAddress(info.GetIpAddress(), info.GetPort()));
                Assert.Same(got.Item2, found);

                // CommandSend takes its target as object: the accepted socket for TCP, the
                // sender's endpoint for UDP.
                object peer = type == EConnectionType.tcp
                    ? (object)((TConnectionInfo_TCP)found.ConnectionInfo).WorkSocket
                    : ((TConnectionInfo_UDP)found.ConnectionInfo).ReceivePoint;
                Assert.True(server.CommandSend(new byte[] { 9, 8 }, peer));
                Tuple<byte[], TConnection> reply;
                Assert.True(atClient.TryTake(out reply, 5000));
                Assert.Equal(new byte[] { 9, 8 }, reply.Item1);
                // The client hands the reply up with the link it came from, as the server does.
                Assert.Equal(type, reply.Item2.ConnectType);
                // The client's connection info carries the server's port, since the reply came
                // from there.
                Assert.Equal(port, reply.Item2.ConnectionInfo.GetPort());

                if (type == EConnectionType.tcp)
                {
                    // The server ends the link: the client reports it once.
                    found.Free();
                    Thread.Sleep(500);
                    Assert.Equal(1, errors);
                }
            }
            finally
            {
                // Client first, then server; this also runs after failed assertions.
                client.Disconnect();
                server.ClosePort();
            }
        }

        // The SMS and console servers built with their host setting hand data up too: an SMS from
        // the modem stand-in, a line from the tracker stand-in (both open COM8 here).
        [Theory]
        [InlineData(EConnectionType.sms)]
        [InlineData(EConnectionType.console)]
        public void SerialServerBuiltWithItsSettingHandsUpData(EConnectionType type)
        {
            // Path of the link file that the helper process opens as its serial port; it is
            // deleted in finally.
            string link = Path.Combine(Environment.CurrentDirectory, "COM8");
            // The SMS helper is given one incoming message; the tracker helper is given a single
            // record.
            Process stand = type == EConnectionType.sms
                ? U1EPASmsTests.StartModem(link, "--sms +886912345678 hello", new BlockingCollection<string>())
                : U1EPAConsoleTests.StartTracker(link, "--day 2023-05-07 --records 1");
            TCommBaseServer server = type == EConnectionType.sms
                ? (TCommBaseServer)new TCommBaseServer_SMS_AVL(new THostSetting_SMS(115200, 8, "", ESMSCommunicationMode.TEXT, Handshake.None))
                : new TCommBaseServer_Console_AVL(new THostSetting_Console(115200, 8) { PortName = link });
            BlockingCollection<string> got = new BlockingCollection<string>();
            ((ICommBase_AVL)server).DataReceiveHandler = (msg, conn) => got.Add(Encoding.Unicode.GetString(msg));
            ((ICommBase_AVL)server).DataErrorHandler = (ex, conn) => { };
            try
            {
                Assert.True(server.OpenPort());
                // The console server sends a command first, with no target, while the SMS helper
                // sends its message unprompted.
                if (type == EConnectionType.console)
                    server.CommandSend(Encoding.ASCII.GetBytes("AT$GETPDS=2000,23,5,7,8,0\r\n"), null);
                string text;
                Assert.True(got.TryTake(out text, 10000), "nothing handed up");
                // The SMS case expects the message body; the console case expects the listed digit
                // string in the line.
                Assert.Contains(type == EConnectionType.sms ? "hello" : "357000000000001", text);
            }
            finally
            {
                server.ClosePort();
                // Kills the helper after the port is closed, then removes its link file.
                stand.Kill();
                File.Delete(link);
            }
        }

        // An SMS server with no service centre sends the modem none, gets each incoming PDU as
        // its own text (a short one after a longer one) and reports the modem's error for the only
        // message it sends.
        [Fact]
        public void SmsServerReceivesEachTextAndReportsAFailedSend()
        {
            string link = Path.Combine(Environment.CurrentDirectory, "COM4");
            BlockingCollection<string> modemSays = new BlockingCollection<string>();
            // The modem refuses one number and queues two incoming messages, the longer one first,
            // so an exact match on the second shows it was read as its own text.
            Process modem = U1EPASmsTests.StartModem(link, "--refuse +886900000000 --sms +886912345678 a-longer-message --sms +886912345678 short", modemSays);
            // Uses a null service centre and PDU mode. modemSays collects what the modem logs, so
            // the absence of a service-centre command can be checked.
            TCommBaseServer server = new TCommBaseServer_SMS_AVL(new THostSetting_SMS(115200, 4, null, ESMSCommunicationMode.PDU, Handshake.None));
            BlockingCollection<string> got = new BlockingCollection<string>();
            BlockingCollection<Exception> errors = new BlockingCollection<Exception>();
            ((ICommBase_AVL)server).DataReceiveHandler = (msg, conn) => got.Add(Encoding.Unicode.GetString(msg));
            ((ICommBase_AVL)server).DataErrorHandler = (ex, conn) => errors.Add(ex);
            try
            {
                Assert.True(server.OpenPort());
                string text;
                Assert.True(got.TryTake(out text, 10000), "nothing handed up");
                Assert.Equal("a-longer-message", text);
                Assert.True(got.TryTake(out text, 5000), "second message not handed up");
                Assert.Equal("short", text);
                // No line the modem logged may start with AT+CSCA, the command that sets the
                // service centre.
                Assert.DoesNotContain(modemSays, line => line.StartsWith("< AT+CSCA"));

                // Sending to the refused number must return false and must also pass the modem's
                // error to DataErrorHandler as an SMSException with code 500.
                Assert.False(server.CommandSend(Encoding.ASCII.GetBytes("AT$GETPDS=0"), "+886900000000"));
                Exception error;
                Assert.True(errors.TryTake(out error, 1000), "no error reported");
                Assert.Equal(500, Assert.IsType<SMSException>(error).ErrorCode);
            }
            finally
            {
                server.ClosePort();
                modem.Kill();
                File.Delete(link);
            }
        }

        // A UDP port in use is refused as a TCP one is.
        [Fact]
        public void UdpServerRefusesAPortInUse()
        {
            int port = FreePort();
            // Two servers on the same UDP port: the first binds, and the second's OpenPort must
            // return false.
            TCommBaseServer_UDP first = new TCommBaseServer_UDP(), second = new TCommBaseServer_UDP();
            first.HostSet(new THostSetting_UDP(IPAddress.Loopback, port));
            second.HostSet(new THostSetting_UDP(IPAddress.Loopback, port));
            try
            {
                Assert.True(first.OpenPort());
                Assert.False(second.OpenPort());
            }
            finally
            {
                // ClosePort is called on the second server too, even though it never opened.
                second.ClosePort();
                first.ClosePort();
            }
        }

        // Disconnecting a UDP client that has received a reply ends its pending receive, not the
        // process. The caller runs in a process of its own (Mono's C# shell): the test host
        // swallows an exception on a pool thread.
        [Fact]
        public void UdpClientDisconnectLeavesTheProcessRunning()
        {
            // The shell needs both assemblies from the test output directory, given by full path.
            string bin = AppDomain.CurrentDomain.BaseDirectory;
            // Starts the shell with redirected streams, so the script can be written in and all
            // output read back.
            Process caller = Process.Start(new ProcessStartInfo("csharp",
                "-r:" + Path.Combine(bin, "CydatroAVLSGHostUtility.dll") + " -r:" + Path.Combine(bin, "CydatroAVLSGHostCommBase.dll"))
                { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true });
            // Runs ten rounds: connect to a local UdpClient, send one byte, reply to it, wait 50
            // ms so the reply is received, then disconnect. The final 500 ms gives any pool-thread
            // exception time to end the process before it prints.
            caller.StandardInput.Write(@"using System.Net; using System.Net.Sockets; using System.Threading; using Cydatro.AVLS.GHost.CommBase;
var peer = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0));
for (int i = 0; i < 10; i++) {
    var client = new TCommBaseClient_UDP();
    client.Connect(IPAddress.Loopback, ((IPEndPoint)peer.Client.LocalEndPoint).Port);
    client.CommandSend(new byte[] { 1 });
    IPEndPoint from = null;
    peer.Receive(ref from);
    peer.Send(new byte[] { 2 }, 1, from);
    Thread.Sleep(50);
    client.Disconnect();
}
Thread.Sleep(500);
Console.WriteLine(""running"");
");
            // Closing standard input ends the script, so the shell runs it and exits.
            caller.StandardInput.Close();
            // Reads standard output to its end, then standard error. Any exception text joins the
            // output and fails the exact match.
            string output = caller.StandardOutput.ReadToEnd() + caller.StandardError.ReadToEnd();
            caller.WaitForExit();
            // Only the word the script prints may remain once whitespace is trimmed.
            Assert.Equal("running", output.Trim());
        }
    }
}
