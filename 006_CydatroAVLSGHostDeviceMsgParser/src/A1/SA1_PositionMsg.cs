/*
 * Holds an A1 position report and a set of J1939 engine readings as typed fields. Both structs use
 * sequential layout, so the fields keep their declared order when marshaled. The position report
 * carries the modem identity, the GPS fix, the I/O bytes, three timestamps and two nested
 * extension records.
 */
using System;
using System.Runtime.InteropServices; 
namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    [StructLayout(LayoutKind.Sequential)]
    public struct SA1_PositionMsg        
    {
        public UInt64 ModemID;
        public UInt16 MessageID;
        public DateTime GPSTime;
        public Single Latitude;
        public Single Longitude;
        public Int32 Altitude;
        public Single Speed;
        public Single Direction;
        public Int32 Odometer;
        public Single HDOP;
        public Byte Satellites;
        public Byte IOInput;
        public Byte IOOutput;
        public Byte VehicleStatus;
        public Single AnalogInput1;
        public Single AnalogInput2;
        public DateTime RTCTime;
        public DateTime SendingTime;
        public TA1_PositionMsg_MsgPos_Extend MsgPosExtend;
        public TA1_ExtendPosData ExtendPosData;
    }
    [StructLayout(LayoutKind.Sequential)]
    public struct SA1_positionMsg_MsgPos_Extend_J1939 
    {
        public Byte FVSS;
        public UInt16 FRPM;
        /// <summary>
        /// FECT and FEOT are the only signed fields here (Int16); the rest are unsigned integers or
        /// bytes.
        /// </summary>
        public Int16 FECT;
        public Byte FFLL;
        public UInt16 FFLC;
        public Int16 FEOT;
        public UInt16 FTBC;
        public Byte FTPL;
        public UInt16 FAxleWeight;
        public UInt32 FTotalDistance;
        public UInt16 FBreakPriPress;        
    }
}
