/*
 * Abstract coordinator tied to one device type; subclasses implement the argument-less DoWork.
 */
using Cydatro.AVLS.GHost.DeviceComm;

namespace Cydatro.AVLS.GHost.DeviceSimulate
{
    public abstract class TWorkCenter
    {
        protected EDeviceType FDeviceType;

        public EDeviceType DeviceType
        {
            get { return FDeviceType; }
        }
        public abstract void DoWork();
    }
}
