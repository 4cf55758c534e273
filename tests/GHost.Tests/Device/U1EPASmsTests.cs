using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.IO.Ports;
using System.Threading;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceComm.U1EPA;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA;
using Xunit;

namespace GHost.Tests.Device
{
    public class U1EPASmsTests
    {
        // A 20-field position line short enough for one SMS (160 GSM characters).
        const string Position = "3001234567,20261215103045,121.512,25.062,60,270,35,9,2,0,0,0,0,20261215103046,123456,60,67890,0,126,000306090C0F1215181B1E2124272A2D303336393C3F4245484B4E515457";
        const string Phone = "+886912345678";

        static string Repo()
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, "stubs/gsmmodem/gsm_modem.py")))
                dir = Path.GetDirectoryName(dir.TrimEnd('/'));
            return dir;
        }

        // The modem stand-in on a pseudo-terminal linked at link; what it prints goes to says.
        internal static Process StartModem(string link, string args, BlockingCollection<string> says)
        {
            File.Delete(link);
            var modem = new Process();
            modem.StartInfo = new ProcessStartInfo("/usr/bin/python3", "-u \"" + Path.Combine(Repo(), "stubs/gsmmodem/gsm_modem.py") + "\" --link \"" + link + "\" " + args)
                { UseShellExecute = false, RedirectStandardOutput = true };
            modem.OutputDataReceived += (s, e) => { if (e.Data != null) says.Add(e.Data); };
            modem.Start();
            modem.BeginOutputReadLine();
            for (int i = 0; i < 50 && !File.Exists(link); i++) Thread.Sleep(100);
            return modem;
        }

        // Start fails when no modem is on the port.
        [Fact]
        public void StartFailsWithoutAModem()
        {
            File.Delete(Path.Combine(Environment.CurrentDirectory, "COM7"));
            TU1EPA_DeviceComm comm = new TU1EPA_DeviceComm(EConnectionType.sms);
            comm.HostSet(new THostSetting_SMS(115200, 7, "", ESMSCommunicationMode.TEXT, Handshake.None));
            Assert.False(comm.Start());
        }

        // The modem stand-in (stubs/gsmmodem) hands SMSCOMM an SMS with a position line;
        // it reaches ReceiveMsgHandler with the sender's SMS node, and a command sent to that node
        // leaves the modem as an SMS to that number, international with its "+" in both modes. The
        // modem's echo of ate0 is no message.
        // SMSCOMM opens COMn in the working directory.
        [Theory]
        [InlineData(ESMSCommunicationMode.TEXT, 5)]
        [InlineData(ESMSCommunicationMode.PDU, 6)]
        public void TrackerIsServedOverSms(ESMSCommunicationMode mode, int com)
        {
            string link = Path.Combine(Environment.CurrentDirectory, "COM" + com);
            var modemSays = new BlockingCollection<string>();
            var modem = StartModem(link, "--sms " + Phone + " " + Position, modemSays);
            TU1EPA_DeviceComm comm = new TU1EPA_DeviceComm(EConnectionType.sms);
            var received = new BlockingCollection<Tuple<TBaseMsg, TDeviceNode>>();
            comm.ReceiveMsgHandler += (m, n) => received.Add(Tuple.Create(m, n));
            try
            {
                comm.HostSet(new THostSetting_SMS(115200, com, "", mode, Handshake.None));
                Assert.True(comm.Start());

                Tuple<TBaseMsg, TDeviceNode> got;
                Assert.True(received.TryTake(out got, 10000), "no message");
                Assert.Equal(3001234567UL, ((TU1EPA_PositionMsg_MsgPos)got.Item1).DataToStruct().ModemID);
                TDeviceNode_SMS node = Assert.IsType<TDeviceNode_SMS>(got.Item2);
                Assert.Equal(Phone, node.PhoneNumber);

                Assert.True(comm.SendMsg(new TU1EPA_ATRequestMsg_FreeCommand("AT$GETPDS=0"), node));
                string line;
                do Assert.True(modemSays.TryTake(out line, 5000), "no SMS sent");
                while (!line.StartsWith("SMS to "));
                Assert.Equal("SMS to " + Phone + (mode == ESMSCommunicationMode.TEXT ? " (text)" : " (7-bit)") + ": AT$GETPDS=0", line);
            }
            finally
            {
                comm.Stop();
                try { modem.Kill(); } catch (InvalidOperationException) { }
                File.Delete(link);
            }
        }
    }
}
