/*
 * Structures for position-message add-ons: camera data packets, a camera output record and a
 * heartbeat clock reading, each formatting its fields as comma-separated text.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    public struct SU1_PosCommand_CCD
    {
        public byte CameraID;
        public UInt16 TotalDataLength;
        public UInt16 PackageNumber;
        public UInt16 PackageDataLength;
        public Byte[] CameraData;
        public byte	CheckSum;	//8-bit checksum on all data.Range:0-255
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += CameraID.ToString() + ",";
            HexPDUStr += TotalDataLength.ToString() + ",";
            HexPDUStr += PackageNumber.ToString() + ",";
            HexPDUStr += PackageDataLength.ToString() + ",";
            // The camera bytes are Base64-encoded to fit in the text; Convert.ToBase64String
            // throws on null, so CameraData must be set.
            HexPDUStr += Convert.ToBase64String(CameraData) + ",";
            HexPDUStr += CheckSum;
            return HexPDUStr;
        }
    }

    public struct SU1_PosCommand_CCDOutput
    {
        public Byte CameraID;
        public byte[] Image;
        /// <summary>
        /// Only the camera id is written; the Image bytes are left out of the text.
        /// </summary>
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += CameraID.ToString();
            return HexPDUStr;
        }
    }

    public struct SU1_PosCommand_Heartbeat
    {
        public byte RTCHour;
        public byte RTCMinute;
        public byte RTCSeconds;
        public byte RTCYear;
        public byte RTCMonth;
        public byte RTCDay;
        /// <summary>
        /// Writes hour, minute, second, year, month and day in that order, as unpadded decimals.
        /// </summary>
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += RTCHour.ToString() + ",";
            HexPDUStr += RTCMinute.ToString() + ",";
            HexPDUStr += RTCSeconds.ToString() + ",";
            HexPDUStr += RTCYear.ToString() + ",";
            HexPDUStr += RTCMonth.ToString() + ",";
            HexPDUStr += RTCDay.ToString();
            return HexPDUStr;
        }
    }
}
