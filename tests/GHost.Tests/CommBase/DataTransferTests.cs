/*
 * Checks the data-transfer layer end to end. A server and a test client are built from a
 * connection type and a coder type, with Payload as the extra type, and exchange an object over
 * loopback; a separate check runs an S1 encoder straight into a decoder. The client encodes a
 * TDataStruct_S1 and sends the bytes, and the server decodes them and calls the callback
 * registered for the frame's (ID, SubID). That callback sends an answer back, which the client's
 * ReceiveMsg decodes and hands to its own callback. Both ends are enabled before sending and
 * disabled in finally, client first.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.Net;
using System.Threading;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.Connection;
using Xunit;

namespace GHost.Tests.CommBase
{
    /// <summary>
    /// Marked serializable and passed as an extra type on both ends so the coders can carry it; the
    /// decoder check below shows that a frame of an unlisted type yields no object.
    /// </summary>
    [Serializable]
    public class Payload
    {
        public string Text;
        public int Number;
    }

    // The caller's client: TDataTransfer_ClientBase leaves the coders, the TAPComm and the receive path to it.
    internal class TestTransferClient : TDataTransfer_ClientBase
    {
        /// <summary>
        /// The base constructor takes only the connection type, so the TAPComm and both coders are
        /// set here. Encoder and decoder get the same struct type and extra types, matching what
        /// the server gets from its own constructor.
        /// </summary>
        public TestTransferClient(EConnectionType CommType, EDataStructType StructType, Type[] ExtraType) : base(CommType)
        {
            FAPComm = new TAPComm_Client();
            FDataEncoder = TDataEncoder.GetInstance(StructType, ExtraType);
            FDataDecoder = TDataDecoder.GetInstance(StructType, ExtraType);
        }

        /// <summary>
        /// Loads the object into the encoder and sends the exported bytes through FCommBase, cast
        /// to TCommBaseClient (the cast throws if it is another kind). Returns whatever CommandSend
        /// reports.
        /// </summary>
        public bool Send(TDataStruct Data)
        {
            FDataEncoder.ImportData(Data);
            return ((TCommBaseClient)FCommBase).CommandSend(FDataEncoder.Export());
        }

        protected override void ReceiveMsg(byte[] msg, TConnection Connection)
        {
            // SourceData stays null when the decoder drops the frame, as for an unlisted type
            // below; nothing is then forwarded to the callbacks.
            FDataDecoder.ImportData(msg);
            if (FDataDecoder.SourceData != null)
                ((TAPComm_Client)FAPComm).OnReceiveMsg_Client(FDataDecoder.SourceData);
        }

        /// <summary>
        /// Sends no heartbeat.
        /// </summary>
        protected override void SendHB()
        {
        }
    }

    public class DataTransferTests
    {
        // Host-to-host transfer routes by (ID, SubID) both ways; a TCP peer that leaves goes offline.
        [Theory]
        [InlineData(EConnectionType.tcp, EDataStructType.S1)]
        [InlineData(EConnectionType.tcp, EDataStructType.XML)]
        [InlineData(EConnectionType.udp, EDataStructType.S1)]
        public void ClientObjectReachesServerCallbackAndAnswerComesBack(EConnectionType type, EDataStructType coder)
        {
            int port = TransportTests.FreePort();
            Type[] extra = new Type[] { typeof(Payload) };
            // The cast gives the conditional expression one type; TCP and UDP settings differ only
            // in class here.
            THostSetting host = type == EConnectionType.tcp
                ? (THostSetting)new THostSetting_TCP(IPAddress.Loopback, port)
                : new THostSetting_UDP(IPAddress.Loopback, port);

            TDataTransfer_Server server = new TDataTransfer_Server(type, coder, extra);
            server.BaseHost = host;
            BlockingCollection<Payload> atServer = new BlockingCollection<Payload>();
            BlockingCollection<Payload> atClient = new BlockingCollection<Payload>();
            ManualResetEvent offline = new ManualResetEvent(false);
            server.OffLineEvent += (sender, conn) => offline.Set();
            // A callback on the same ID with another SubID adds null. If routing ignored the
            // SubID, that null could be taken first and reading got.Text would throw.
            server.RegistCallBack(new TCallBackInfo((sender, data, conn) => atServer.Add(null), 7, 9));
            server.RegistCallBack(new TCallBackInfo((sender, data, conn) =>
            {
                atServer.Add((Payload)data);
                // Answers on the connection the frame came from, with SubID 2, the pair the client
                // registered.
                server.Send(new TDataStruct_S1(new Payload { Text = "answer", Number = 2 }, 7, 2), conn);
            }, 7, 1));

            TestTransferClient client = new TestTransferClient(type, coder, extra);
            client.RegistCallBack(new TCallBackInfo((sender, data, conn) => atClient.Add((Payload)data), 7, 2));
            client.ReConnectTime = 100;
            client.TargetHost = host;
            try
            {
                server.Enable = true;
                client.Enable = true;
                Stopwatch sw = Stopwatch.StartNew();
                // Polls every 20 ms for up to 5 s until the client reports the link online.
                while (client.LineCondition != ELineCondition.OnLine && sw.ElapsedMilliseconds < 5000)
                    Thread.Sleep(20);
                Assert.Equal(ELineCondition.OnLine, client.LineCondition);

                Assert.True(client.Send(new TDataStruct_S1(new Payload { Text = "hello", Number = 1 }, 7, 1)));
                Payload got;
                Assert.True(atServer.TryTake(out got, 5000));
                Assert.Equal("hello", got.Text);
                Assert.Equal(1, got.Number);
                // The answer shows that the server callback's Send reached the client's callback
                // for (7, 2).
                Assert.True(atClient.TryTake(out got, 5000));
                Assert.Equal("answer", got.Text);
                Assert.Equal(2, got.Number);

                // Only TCP checks OffLineEvent: disabling the client must end the link, and the
                // server must report it within 5 s.
                if (type == EConnectionType.tcp)
                {
                    client.Enable = false;
                    Assert.True(offline.WaitOne(5000));
                }
            }
            finally
            {
                // Runs even after a failed assertion, so neither end stays enabled after the test.
                client.Enable = false;
                server.Enable = false;
            }
        }

        // An S1 frame whose payload is of a type the receiver does not list is dropped, as the XML coder drops it.
        [Fact]
        public void S1FrameOfAnUnlistedTypeIsDropped()
        {
            // The encoder lists no extra types and encodes a Version; the decoder lists only
            // Payload, so it finds the type unlisted and leaves SourceData null.
            TDataEncoder encoder = TDataEncoder.GetInstance(EDataStructType.S1, null);
            encoder.ImportData(new TDataStruct_S1(new Version(1, 2), 7, 1));
            TDataDecoder decoder = TDataDecoder.GetInstance(EDataStructType.S1, new Type[] { typeof(Payload) });
            decoder.ImportData(encoder.Export());
            Assert.Null(decoder.SourceData);
        }
    }
}
