using System;
using System.Collections.Concurrent;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.Common;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceComm.U1EPA;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA;
using Cydatro.AVLS.GHost.Utility.Common;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Xunit;

namespace GHost.Tests.Device
{
    public class U1EPADeviceCommTests
    {
        internal const string Position = "3001234567,20261215103045,121.5125,25.0625,60.5,270,35,9,2,3,1,1.25,2.5,20261215103046,123456,58,67890,2400,126,000306090C0F1215181B1E2124272A2D303336393C3F4245484B4E5154575A";

        static byte[] Ascii(string s) { return Encoding.ASCII.GetBytes(s); }

        // What the device's side of the test holds: a TCP client or a UDP socket.
        class Device : IDisposable
        {
            TcpClient tcp; UdpClient udp; IPEndPoint host;
            public Device(EConnectionType type, int port)
            {
                host = new IPEndPoint(IPAddress.Loopback, port);
                if (type == EConnectionType.tcp) { tcp = new TcpClient(); tcp.Connect(host); tcp.ReceiveTimeout = 5000; }
                else { udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)); udp.Client.ReceiveTimeout = 5000; }
            }
            public void Send(byte[] b) { if (tcp != null) tcp.GetStream().Write(b, 0, b.Length); else udp.Send(b, b.Length, host); }
            public byte[] Receive()
            {
                if (udp != null) { IPEndPoint from = null; return udp.Receive(ref from); }
                byte[] buf = new byte[1024];
                int n = tcp.GetStream().Read(buf, 0, buf.Length);
                Array.Resize(ref buf, n);
                return buf;
            }
            public void Dispose() { if (tcp != null) tcp.Close(); if (udp != null) udp.Close(); }
        }

        // A device's position reaches ReceiveMsgHandler with its GPRS node, a
        // command goes back to it in the text encoding set (an unknown code page gives
        // Encoding.Default), a synch is echoed, the log records the traffic, and a device that
        // leaves is removed.
        [Theory]
        [InlineData(EConnectionType.tcp)]
        [InlineData(EConnectionType.udp)]
        public void DeviceIsServedOverTheNetwork(EConnectionType type)
        {
            int port = GHost.Tests.CommBase.TransportTests.FreePort();
            TU1EPA_DeviceComm comm = new TU1EPA_DeviceComm(type);
            var received = new BlockingCollection<Tuple<TBaseMsg, TDeviceNode>>();
            var added = new BlockingCollection<TObjectUnit>();
            var removed = new BlockingCollection<TObjectUnit>();
            var logged = new BlockingCollection<string>();
            TLogMgr log = new TLogMgr(Path.GetTempPath(), "u1epa-device", true, TLogMgr.ESaveRule.sequential, 0);
            log.AddLogEventHandler += r => logged.Add(r.msg);
            comm.LogSet(log);
            comm.ReceiveMsgHandler += (m, n) => received.Add(Tuple.Create(m, n));
            comm.NewConnection += id => added.Add(id);
            comm.RemoveConnection += id => removed.Add(id);
            if (type == EConnectionType.tcp) comm.HostSet(new THostSetting_TCP(IPAddress.Loopback, port));
            else comm.HostSet(new THostSetting_UDP(IPAddress.Loopback, port));
            Assert.True(comm.Start());
            Assert.Equal(EDeviceCommState.Open, comm.DeviceCommState);
            try
            {
                using (Device device = new Device(type, port))
                {
                    device.Send(Ascii(Position + "\r\n"));
                    Tuple<TBaseMsg, TDeviceNode> got;
                    Assert.True(received.TryTake(out got, 5000));
                    Assert.Equal(3001234567UL, Assert.IsType<TU1EPA_PositionMsg_MsgPos>(got.Item1).DataToStruct().ModemID);
                    TDeviceNode_GPRS node = Assert.IsType<TDeviceNode_GPRS>(got.Item2);
                    Assert.Equal("3001234567", node.UnitID.ToString());
                    TObjectUnit id;
                    Assert.True(added.TryTake(out id, 5000));
                    Assert.Equal("3001234567", id.ToString());

                    Assert.True(comm.SendMsg(new TU1EPA_ATRequestMsg_FreeCommand("AT$GETPDS=0"), node));
                    Assert.Equal("AT$GETPDS=0", Encoding.ASCII.GetString(device.Receive()));
                    comm.SetTextEncoding("big5");
                    Assert.True(comm.SendMsg(new TU1EPA_ATRequestMsg_FreeCommand("AT$MSG=車輛"), node));
                    Assert.Equal(Encoding.GetEncoding("big5").GetBytes("AT$MSG=車輛"), device.Receive());
                    comm.SetTextEncoding("no-such-code-page");
                    Assert.True(comm.SendMsg(new TU1EPA_ATRequestMsg_FreeCommand("AT$MSG=車輛"), node));
                    Assert.Equal(Encoding.Default.GetBytes("AT$MSG=車輛"), device.Receive());

                    byte[] synch = { 0xFA, 0xF8, 0x34, 0x12, 0x78, 0x56, 0x34, 0x12 };
                    device.Send(synch);
                    Assert.Equal(synch, device.Receive());
                    Assert.True(received.TryTake(out got, 5000));
                    Assert.IsType<TU1EPA_Synch>(got.Item1);
                    // The monitor counts the two packets under 003's key and starts again.
                    var item = comm.CollectItems()[0];
                    Assert.Equal(TMonitorDefinition.DeviceCommPackageInput, item.ItemName);
                    Assert.Equal(2, item.Value);
                    Assert.Equal(0, comm.CollectItems()[0].Value);

                    string line;
                    bool sawIn = false, sawOut = false;
                    while (logged.TryTake(out line, 2000) && !(sawIn && sawOut))
                    {
                        sawIn |= line.StartsWith("DEV |AVL_INPUT |");
                        sawOut |= line.StartsWith("DEV |SER_INPUT |") && line.Contains("AT$GETPDS=0");
                    }
                    Assert.True(sawIn && sawOut);
                }
                if (type == EConnectionType.tcp)
                {
                    TObjectUnit gone;
                    Assert.True(removed.TryTake(out gone, 5000));
                    Assert.Equal("3001234567", gone.ToString());
                }
            }
            finally
            {
                comm.Stop();
            }
            Assert.Equal(EDeviceCommState.Close, comm.DeviceCommState);
            Assert.Equal(EConnectionType.none, comm.ConnectionType);
        }
    }
}
