using System.Collections.Concurrent;
using Cydatro.AVLS.GHost.DeviceComm;
using Xunit;

namespace GHost.Tests.Device.Tasks
{
    public class SimulateTests
    {
        // The activity timer runs DoWork on each tick over the points in the order added, from
        // the first; Stop ends the ticks.
        [Fact]
        public void ActMgrPlaysPointsOnItsTimer()
        {
            TestActMgr mgr = new TestActMgr();
            BlockingCollection<double> played = new BlockingCollection<double>();
            mgr.EvActChanged += s => played.Add(((TestPoint)s).Lat);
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

        // The heartbeat timer calls AVLCheck on every tick, and what it hands up reaches
        // ReceiveMsgHandler with its node.
        [Fact]
        public void HeartbeatHandsMessagesUp()
        {
            TestDeviceSimulate device = new TestDeviceSimulate();
            BlockingCollection<string> received = new BlockingCollection<string>();
            device.ReceiveMsgHandler += (msg, node) => received.Add(msg.DataToString() + " @" + ((TDeviceNode_Console)node).Port);
            device.AVLCheckTimeInterval = 20;

            device.Start();
            try
            {
                string text;
                for (int i = 1; i <= 3; i++)
                {
                    Assert.True(received.TryTake(out text, 5000));
                    Assert.Equal("HB @1", text);
                }
            }
            finally
            {
                device.Stop();
            }
        }
    }
}
