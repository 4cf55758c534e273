/*
 * Describes the U1EPA device for support queries. The constructor fixes the hardware name,
 * firmware, tracking-device version and release date as constants, the properties only read them,
 * and DataToString joins them with the device type into one pipe-separated line.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceComm.U1EPA
{
    public class TU1EPA_SupportInfo : TSupportInfo
    {
        private string FHardWare;
        private string FFirmware;
        private DateTime FReleaseDate;

        public TU1EPA_SupportInfo()
        {
            FDeviceType = EDeviceType.U1EPA;
            FHardWare = "U1EPA";
            FFirmware = "0";
            FTrackingDevice = "1.0";

            FReleaseDate = new DateTime(2013, 2, 26);
        }


        public override string DataToString()
        {
            // In the custom format yyyy/MM/dd, "/" is the current culture's date separator, so the
            // text depends on the calling thread's culture.
            return ("DeviceType |" + FDeviceType.ToString() + " |HardWare |" + FHardWare + " |Firmware |" + FFirmware + 
                " |TrackingDevice |" + FTrackingDevice + " |Release Date |" + FReleaseDate.ToString("yyyy/MM/dd"));
        }

        #region Property

        /// <summary>
        /// [Get]硬體版本
        /// </summary>
        public string HardWare { get { return FHardWare; } }

        /// <summary>
        /// [Get]韌體版本
        /// </summary>
        public string Firmware { get { return FFirmware; } }


        /// <summary>
        /// [Get]發表日期
        /// </summary>
        public DateTime ReleaseDate { get { return FReleaseDate; } }
        #endregion
    }

}
