/*
 * Shared definitions for device communication: device models, node kinds and communication states.
 * It also holds the Start/Stop switch that IDeviceInterface extends with a device type, and an
 * abstract support-info holder whose subclasses fill it and render it through DataToString.
 */
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceTask;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Cydatro.AVLS.GHost.Utility.Common;

namespace Cydatro.AVLS.GHost.DeviceComm
{
    public enum EDeviceType
    {
        TTIA = -1,        
        none = 0,
        SkyGuard = 1,
        A1 = 2,
        EV6 = 3,
        P1 = 4,
        Xseries = 5,
        U1 = 6,
        U1EPA = 7
    }

    public enum ENodeType
    {
        none = 0,
        gprs = 1,
        sms = 2,
        console = 3
    }

    public enum EDeviceCommState
    {
        Close = 0,
        Open = 1,
        Reset = 2,     
    }

    public interface ISwitch
    {
        bool Start();
        void Stop();
    }

    public interface IDeviceInterface : ISwitch
    {
        EDeviceType DeviceType { get; }
    }

    /// <summary>
    /// The protected constructor means instances come only from subclasses, which also set
    /// FTrackingDevice and FDeviceType.
    /// </summary>
    public abstract class TSupportInfo
    {
        protected string FTrackingDevice;
        protected EDeviceType FDeviceType;

        protected TSupportInfo() { }

        public abstract string DataToString();

        public string TrackingDevice { get { return FTrackingDevice; } }
    }
}
