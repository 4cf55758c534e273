using System.Collections.Concurrent;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Xunit;

namespace GHost.Tests.Device.Tasks
{
    public class SimulateTests
    {
        // The activity timer plays the points in order through DoWork, then stops.
        [Fact]
        public void ActMgrPlaysPointsOnItsTimer()
        {
            TestActMgr mgr = new TestActMgr();
            BlockingCollection<double> played = new BlockingCollection<double>();
            mgr.EvActChanged += s => played.Add(((TestActMgr)s).Current.Lat);
            mgr.ActInterval = 20;
            mgr.AddAct(new TestPoint(1));
            mgr.AddAct(new TestPoint(2));
            mgr.AddAct(new TestPoint(3));

            Assert.True(mgr.Start());
            double lat;
            for (int i = 1; i <= 3; i++)
            {
                Assert.True(played.TryTake(out lat, 5000));
                Assert.Equal(i, lat);
            }
            Assert.False(mgr.isRunning);
            Assert.False(played.TryTake(out lat, 100));
        }

        // The heartbeat timer calls AVLCheck; its work goes through the work center and the
        // message comes up through ReceiveMsgHandler, in order.
        [Fact]
        public void HeartbeatHandsMessagesUp()
        {
            TestDeviceSimulate device = new TestDeviceSimulate();
            BlockingCollection<string> received = new BlockingCollection<string>();
            device.ReceiveMsgHandler += (msg, node) => received.Add(msg.DataToString() + " @" + ((TDeviceNode_Console)node).Port);
            device.AVLCheckTimeInterval = 20;

            Assert.True(device.Start());
            try
            {
                string text;
                for (int i = 1; i <= 3; i++)
                {
                    Assert.True(received.TryTake(out text, 5000));
                    Assert.Equal("HB" + i + " @1", text);
                }
                Assert.Equal(EDeviceCommState.Open, device.DeviceCommState);
            }
            finally
            {
                device.Stop();
            }
            lock (device)
                Assert.Empty(device.WorkCenter.Works);
        }
    }
}
