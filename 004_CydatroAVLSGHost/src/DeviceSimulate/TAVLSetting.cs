/*
 * Abstract base for a simulated device's AVL settings; it carries only the device type, which
 * subclasses set through the protected field.
 */
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.CommBase;

namespace Cydatro.AVLS.GHost.DeviceSimulate
{
    /// <summary>
    /// 设备AVL设定
    /// </summary>
    public abstract class TAVLSetting
    {
        protected EDeviceType FDeviceType;

        public EDeviceType DeviceType
        {
            get { return FDeviceType; }
        }
    }
}
