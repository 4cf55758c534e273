using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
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
    public class U1EPAConsoleTests
    {
        internal static string RepoRoot()
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, "GHost.slnx"))) dir = Path.GetDirectoryName(dir);
            return dir;
        }

        // Starts the tracker stand-in (stubs/tracker) on a pseudo-terminal linked at the returned
        // path; the test process needs stubs/ptyshim in LD_PRELOAD to open it.
        internal static Process StartTracker(string link, string args)
        {
            Process p = Process.Start(new ProcessStartInfo("python3",
                Path.Combine(RepoRoot(), "stubs/tracker/u1epa_tracker.py") + " --link " + link + " " + args) { UseShellExecute = false });
            for (int i = 0; i < 100 && !File.Exists(link); i++) Thread.Sleep(50);
            Assert.True(File.Exists(link), "the tracker stand-in did not start");
            return p;
        }

        // A tracker on a serial line; the command goes out, the day's position lines and
        // the command result come in with a console node.
        [Fact]
        public void TrackerIsServedOverASerialConsole()
        {
            string link = Path.Combine(Path.GetTempPath(), "ttyU1EPA" + Process.GetCurrentProcess().Id);
            Process tracker = StartTracker(link, "--day 2023-05-07 --records 3");
            TU1EPA_DeviceComm comm = new TU1EPA_DeviceComm(EConnectionType.console);
            var received = new BlockingCollection<Tuple<TBaseMsg, TDeviceNode>>();
            comm.ReceiveMsgHandler += (m, n) => received.Add(Tuple.Create(m, n));
            try
            {
                comm.HostSet(new THostSetting_Console(115200, 9) { PortName = link });
                Assert.True(comm.Start());
                Assert.True(comm.SendMsg(new TU1EPA_ATRequestMsg_FreeCommand("AT$GETPDS=2000,23,5,7,8,0"), new TDeviceNode_Console(9, EDeviceType.U1EPA)));
                Tuple<TBaseMsg, TDeviceNode> got;
                for (int i = 0; i < 3; i++)
                {
                    Assert.True(received.TryTake(out got, 5000));
                    SU1EPA_PositionMsg pos = Assert.IsType<TU1EPA_PositionMsg_MsgPos>(got.Item1).DataToStruct();
                    Assert.Equal(357000000000001UL, pos.ModemID);
                    Assert.Equal(new DateTime(2023, 5, 7, 8, 0, 29).AddSeconds(30 * i), pos.RTCTime);
                    Assert.Equal(9, Assert.IsType<TDeviceNode_Console>(got.Item2).Port);
                }
                Assert.True(received.TryTake(out got, 5000));
                Assert.Contains("GETPDS", got.Item1.DataToString());
                Assert.IsType<TDeviceNode_Console>(got.Item2);
            }
            finally
            {
                comm.Stop();
                tracker.Kill();
                File.Delete(link);
            }
        }
    }
}
