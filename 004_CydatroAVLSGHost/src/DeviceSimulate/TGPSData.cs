/*
 * Abstract base for a set of GPS data tied to one device type; Import receives another TGPSData,
 * and its handling is left to subclasses.
 */
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.DeviceComm;

namespace Cydatro.AVLS.GHost.DeviceSimulate
{
    /// <summary>
    /// GPS数据集
    /// </summary>
    public abstract class TGPSData
    {
        protected EDeviceType FDeviceType;

        public EDeviceType DeviceType
        {
            get { return FDeviceType; }
        }

        public abstract void Import(TGPSData GPSData);
    }
}
