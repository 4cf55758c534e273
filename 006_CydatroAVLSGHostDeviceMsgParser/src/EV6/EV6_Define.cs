/*
 * Declares the EV6 message, request, command and header kinds and the EV6 position record. The
 * record holds the unit ID as text, the fix, three input bytes and a trailing code-value string.
 */
using System;
using System.Runtime.InteropServices; 
namespace Cydatro.AVLS.GHost.DeviceMsgParser.EV6
{
    public enum EMsgType
    {
        none,
        EV6_RequestMsg,
        EV6_ResponseMsg,
        EV6_PositionMsg,
        EV6_Acknowledgement,
        /// <summary>
        /// Set explicitly to 6, so the members before it take 0 to 4 and no member takes 5.
        /// </summary>
        EV6_ErrorResponse = 6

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
        /// The values are character codes: 98 for 'b' and 99 for 'c'.
        /// </summary>
        BinaryCommand = (byte)'b',
        FreeCommand = (byte)'c'


    }
    public enum EHeadeType
    {
        none,
        EV6_GPRS
    }
    [StructLayout(LayoutKind.Sequential)]
    public struct SEV6_PositionMsg
    {
        public String UnitID;
        public DateTime GPSTime;
        public Single Latitude;
        public Single Longitude;
        public Single Speed;
        public Single Direction;
        public Byte Satellites;
        public Byte IOInput1;
        public Byte IOInput2;
        public Byte IOInput3;
        public UInt32 UserDefine;
        public Byte DataType;
        public String CodeValue;     
    }
}
