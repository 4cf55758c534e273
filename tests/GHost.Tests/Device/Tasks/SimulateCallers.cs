using System.Collections.Generic;
using System.Text;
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

        public TestPoint(double lat)
        {
            FDeviceType = EDeviceType.U1EPA;
            Lat = lat;
        }

        public override void Import(TGPSData GPSData) { Lat = ((TestPoint)GPSData).Lat; }
    }

    // Plays the next point into Current on each tick; stops after the last unless it loops.
    class TestActMgr : TActMgr
    {
        public readonly TestPoint Current = new TestPoint(0);

        public override event DeActEventHandler EvActChanged;

        protected override void DoWork(object sender, ElapsedEventArgs e)
        {
            lock (this)
            {
                if (FActIndex < 0 || FActIndex >= ActList.Count)
                    return;
                Current.Import(ActList[FActIndex]);
                FActIndex++;
                if (FActIndex == ActList.Count)
                {
                    if (FisLoop)
                        FActIndex = 0;
                    else
                        Stop();
                }
                if (EvActChanged != null)
                    EvActChanged(this);
            }
        }
    }

    class SendWork : TWork
    {
        private readonly TestDeviceSimulate FDevice;
        private readonly TBaseMsg FMsg;

        public SendWork(TestDeviceSimulate device, TBaseMsg msg)
        {
            FDevice = device;
            FMsg = msg;
            FWorktype = EWorktype.send;
            FWorkStatus = EWorkStatus.waiting;
        }

        public override bool DoWork()
        {
            FDevice.SendMsg(FMsg, FDevice.Node);
            FWorkStatus = EWorkStatus.delete;
            return true;
        }
    }

    // Runs the waiting works, then drops the finished ones.
    class TestWorkCenter : TWorkCenter
    {
        public readonly List<TWork> Works = new List<TWork>();

        public TestWorkCenter() { FDeviceType = EDeviceType.U1EPA; }

        public override void DoWork()
        {
            foreach (TWork work in Works)
                if (work.WorkStatus == EWorkStatus.waiting)
                    work.DoWork();
            Works.RemoveAll(w => w.WorkStatus == EWorkStatus.delete);
        }
    }

    // Each heartbeat queues a send of "HBn" to the work center and runs it; the transport is a
    // loop back, so what is sent is received and handed up.
    class TestDeviceSimulate : TDeviceSimulate
    {
        public readonly TDeviceNode Node = new TDeviceNode_Console(1, EDeviceType.U1EPA);
        public readonly TestWorkCenter WorkCenter = new TestWorkCenter();
        private int FBeat = 0;

        public TestDeviceSimulate() { FDeviceType = EDeviceType.U1EPA; }

        public override bool Start()
        {
            FDeviceCommState = EDeviceCommState.Open;
            AVLCheckTime.Enabled = true;
            return true;
        }

        public override void Stop()
        {
            AVLCheckTime.Enabled = false;
            FDeviceCommState = EDeviceCommState.Close;
        }

        protected override void AVLCheck(object sender, ElapsedEventArgs e)
        {
            lock (this)
            {
                FBeat++;
                WorkCenter.Works.Add(new SendWork(this, new TestMsg("HB" + FBeat)));
                WorkCenter.DoWork();
            }
        }

        public override void SendMsg(TBaseMsg msg, TDeviceNode node)
        {
            ReceiveMsg(Encoding.ASCII.GetBytes(msg.DataToString()), null);
        }

        protected override void ReceiveMsg(byte[] msg, TConnection Connection)
        {
            SendReceiveEvent(new TestMsg(Encoding.ASCII.GetString(msg)), Node);
        }
    }
}
