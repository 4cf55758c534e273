/*
 * Declares the Xseries message, request, command, response and header kinds and the Xseries
 * position record. The record keeps the unit ID and the extra data as strings and has a numeric
 * report ID.
 */
using System;
using System.Runtime.InteropServices;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.Xseries
{
    public enum EMsgType
    {
        none,
        Xseries_RequestMsg,
        Xseries_ResponseMsg,
        Xseries_PositionMsg,
        Xseries_Acknowledgement,
        Xseries_ErrorResponse = 6
    }
    public enum ERequestType
    {
        none,
        Query,
        Setting
    }
    public enum ECommandType
    {
        none = 0, 
        /// <summary>
        /// These are 98 and 99, the character codes of 'b' and 'c', as in EV6.
        /// </summary>
        BinaryCommand = (byte)'b',
        FreeCommand = (byte)'c'
    }
    public enum EResponseType
    {
        Normal = 0,
        MMSG = 1
    }
    public enum EHeadeType
    {
        none,        
        Xseries_GPRS
    }
    [StructLayout(LayoutKind.Sequential)]
    public struct SXseries_PositionMsg
    {
        public String UnitID;       
        public DateTime GPSTime;
        /// <summary>
        /// Longitude comes before Latitude here, the reverse of the EV6 and A1 records; Altitude is
        /// a Single rather than an Int32.
        /// </summary>
        public Single Longitude;
        public Single Latitude;
        public Single Speed;
        public Single Heading;
        public Single Altitude;
        public Byte Satellites;
        public Int32 ReportId;
        public Byte IOInput;
        public Byte IOOutput;
        public String ExtendData;       
    }
}
