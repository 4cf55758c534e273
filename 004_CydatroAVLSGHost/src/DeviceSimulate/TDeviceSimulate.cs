/*
 * Base for a simulated device. Subclasses supply sending, starting, stopping, a heartbeat handler
 * and a receive handler, while this class holds the shared parser, activity manager, settings,
 * current GPS data and communication client. The AVLCheckTime timer calls AVLCheck on each tick
 * once a subclass enables it. Received messages reach subscribers through SendReceiveEvent,
 * together with the node they came from.
 */
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.Connection;

namespace Cydatro.AVLS.GHost.DeviceSimulate
{
    /// <summary>
    /// 设备仿真的基本要求
    /// </summary>
    public abstract class TDeviceSimulate : IDeviceInterface, ISwitch
    {
        protected EDeviceType FDeviceType;
        protected TMsgParse FMsgParser;
        protected TActMgr FActMgr;
        protected TAVLSetting FAVLSetting;
        protected TGPSData FGPSData;
        protected TCommBaseClient FCommBase;

        public delegate void ReceiveMsgEventHandler(TBaseMsg msg,TDeviceNode node);
        /// <summary>
        /// Backing delegate for ReceiveMsgHandler; the explicit add and remove accessors combine
        /// all subscribers into this one field.
        /// </summary>
        private ReceiveMsgEventHandler FReceiveEvent;
        //设备心跳时间
        protected System.Timers.Timer AVLCheckTime = new System.Timers.Timer();

        public TDeviceSimulate()
        {
            // Wired in the constructor so that every subclass's AVLCheck runs on heartbeat ticks;
            // the timer is not enabled here.
            AVLCheckTime.Elapsed += AVLCheck;
        }
        
        public event ReceiveMsgEventHandler ReceiveMsgHandler
        {
            add { FReceiveEvent += value; }
            remove { FReceiveEvent -= value; }
        }

        public abstract void SendMsg(TBaseMsg msg, TDeviceNode node);
        public abstract bool Start();
        public abstract void Stop();

        public TActMgr ActMgr{get{return FActMgr;}}

        //发送GPS数据点心跳时间
        public double AVLCheckTimeInterval 
        { 
             get
             {
                return AVLCheckTime.Interval; 
             }
             set
             {
                AVLCheckTime.Interval = value;
             }
         }

        /// <summary>
        /// 设备心跳事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected abstract void AVLCheck(object sender, System.Timers.ElapsedEventArgs e);
        /// <summary>
        /// 接收消息 
        /// </summary>
        protected abstract void ReceiveMsg(byte[] msg, TConnection Connection);

        /// <summary>
        /// These start as Close and none until a subclass changes them.
        /// </summary>
        protected EDeviceCommState FDeviceCommState = EDeviceCommState.Close;
        protected EConnectionType FConnectionType = EConnectionType.none;

        public EDeviceType DeviceType
        {
            get { return FDeviceType; }
        }
        protected void SendReceiveEvent(TBaseMsg msg,TDeviceNode node)
        {
            // Skipping the call when nobody has subscribed avoids a NullReferenceException from
            // invoking a null delegate.
            if (FReceiveEvent != null)
            {
                FReceiveEvent(msg, node);
            }
        }

        public EDeviceCommState DeviceCommState
        {
            get { return FDeviceCommState; }
        }
        public EConnectionType ConnectionType
        {
            get { return FConnectionType; }
        }



    }
}
