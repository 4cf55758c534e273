/*
 * Defines single-value holders for extended position readings. Each has a DataToString that
 * returns its value as plain decimal text.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public struct SU1EPA_ExtPositionMsg_OBDECT
    {
        public byte temperature;
        public string DataToString()
        {
            string strResult = "";
            strResult += temperature.ToString();
            return strResult;
        }
    }

    public struct SU1EPA_ExtPositionMsg_OBDPDL
    {
        public byte PedalPosition;
        public string DataToString()
        {
            string strResult = "";
            strResult += PedalPosition.ToString();
            return strResult;
        }
    }
    public struct SU1EPA_ExtPositionMsg_OBDLFL
    {
        public byte FuelLevel;
        public string DataToString()
        {
            string strResult = "";
            strResult += FuelLevel.ToString();
            return strResult;
        }
    }
    /// <summary>
    /// Unlike the byte-sized structs, this value is a UInt16, so its text can range from 0 to
    /// 65535.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_OBDAFE
    {
        public UInt16 AverageFuelEconomy;
        public string DataToString()
        {
            string strResult = "";
            strResult += AverageFuelEconomy.ToString();
            return strResult;
        }  
    }
    public struct SU1EPA_ExtPositionMsg_OBDTFU
    {
        public byte FuelLevel;
        public string DataToString()
        {
            string strResult = "";
            strResult += FuelLevel.ToString();
            return strResult;
        }
    }
    /// <summary>
    /// Acceleration is also a UInt16, and DataToString shows the raw number with no scaling and no
    /// sign.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_OBDJAD
    {
        public UInt16 Acceleration;
        public string DataToString()
        {
            string strResult = "";
            strResult += Acceleration.ToString();
            return strResult;
        }

    }
  
}
