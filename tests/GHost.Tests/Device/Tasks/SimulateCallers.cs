using System.Timers;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceSimulate;

namespace GHost.Tests.Device.Tasks
{
    // The caller's part: the minimal classes a program hands to 004's device simulation.

    class TestPoint : TGPSData
    {
        public double Lat;

        public TestPoint(double lat) { Lat = lat; }

        public override void Import(TGPSData GPSData) { }
    }

    // Hands the point at the cursor up on each tick and moves on; stops after the last.
    class TestActMgr : TActMgr
    {
        public override event DeActEventHandler EvActChanged;

        protected override void DoWork(object sender, ElapsedEventArgs e)
        {
            lock (this)
            {
                if (FActIndex >= ActList.Count)
                    return;
                TGPSData point = ActList[FActIndex++];
                if (FActIndex == ActList.Count)
                    Stop();
                if (EvActChanged != null)
                    EvActChanged(point);
            }
        }
    }

    // Each heartbeat hands "HB" up with the device's node.
    class TestDeviceSimulate : TDeviceSimulate
    {
        public readonly TDeviceNode Node = new TDeviceNode_Console(1, EDeviceType.U1EPA);

        public override bool Start()
        {
            AVLCheckTime.Enabled = true;
            return true;
        }

        public override void Stop()
        {
            AVLCheckTime.Enabled = false;
        }

        protected override void AVLCheck(object sender, ElapsedEventArgs e)
        {
            SendReceiveEvent(new TestMsg("HB"), Node);
        }

        public override void SendMsg(TBaseMsg msg, TDeviceNode node) { }

        protected override void ReceiveMsg(byte[] msg, TConnection Connection) { }
    }
}
