/*
 * Defines the U1EPA numbering and position record. The command, header, report, message,
 * position-message and request kinds and the report IDs give each name shared with U1 the same
 * number, written out here explicitly. ExtendPosDataType does not follow U1, and three further
 * enums give field positions inside request value lists. The position record is a smaller form of
 * U1's, without HDOP, VehicleStatus or SendingTime.
 */
using System;
using System.Runtime.InteropServices;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{    
    public enum ECommandType
    {
        none = 0,
        U1EPA_ModemID = 1,
        U1EPA_Hosts = 2,
        U1EPA_IPType = 4,
        U1EPA_NetConfig = 8,
        U1EPA_GPRSEN = 9,
        U1EPA_HeartBeat = 10,
        U1EPA_SMSDST = 14,
        U1EPA_PDSR = 28,
        U1EPA_Getpds = 29,
        U1EPA_GF = 45,
        U1EPA_GFEN = 46,
        U1EPA_GetCAM = 65,
        U1EPA_Fuel = 67,
        U1EPA_APN = 68,
        U1EPA_FormatType = 69,
        U1EPA_SCHED = 70,
        U1EPA_PWRM = 71,
        U1EPA_OBDMODE = 72,
        U1EPA_OBDRPT = 73,
        U1EPA_IGN = 74,
        U1EPA_IGNEN = 75,
        U1EPA_OBDGDTC = 76,
        U1EPA_Garmin = 80,
        CommandResult = 98,
        FreeCommand = 99
    }
    public enum EHeadeType
    {
        none = 0,
        U1EPA_GPRS = 1
    }
    public enum EMsgReportType
    {
        none = 0,
        Position = 1,
        GeoFence = 2,
        RFID = 3
    }
    /// <summary>
    /// Only kinds 0 to 4 exist; U1's TextMsg, ErrorResponse and Garmin kinds have no counterpart
    /// here.
    /// </summary>
    public enum EMsgType
    {
        none = 0,
        U1EPA_RequestMsg = 1,
        U1EPA_ResponseMsg = 2,
        U1EPA_PositionMsg = 3,
        U1EPA_Acknowledgement = 4
    }
    public enum EPositionMsg_MsgType
    {
        none = 0,
        GPSMsg = 1,
        HeartBeatMsg = 2,
        CCDMsg = 3
    }
    public enum ERequestType
    {
        none = 0,
        Query = 1,
        Setting = 2
    }
    public enum EMessageID
    {
        GetPosition = 0,
        LogPosition = 1,
        TrackingPosition = 2,
        ignitionAlert = 11,
        Input1Alert = 12,
        Input2Alert = 13,
        Input3Alert = 14,
        Input4Alert = 15,
        Input5Alert = 16,
        Input6Alert = 17,
        Input7Alert = 18,
        RFID = 21,
        BarcodeReport = 35,
        FTPDownloadReport = 59,
        FTPDownloadFail = 60,
        FileUpdateReport = 61,
        FileUpdateFail = 62,
        PowerUpAlert = 160,
        EngineAlert = 161,
        HighSpeedAlert = 162,
        HighSpeedReport = 163,		
        GeoFenceEntryAlert = 164,
        GeoFenceExitAlert = 165,
        MainPowerLowAlert = 166,
        MainPowerFailureAlert = 167,
        BatteryPowerLowAlert = 168,
        BatteryPowerFailureAlret = 169,
        HeartBeat = 171,
        GPSFailureAlert = 172,
        GPSAntennaFailureAlert = 173,
        HomeAlert = 174,
        MainPowerRestoredAlert = 175,
        BatteryPowerRestored = 176,
        TowAlert = 177,
        GPSModuleFailureAlert = 178,
        MotionDetectionAlert = 179,
        ImpactDetectionAlert = 180,
        PreImpactDataAlert = 181,
        PostImpactDataAlert = 182,
        IdleAlert = 183,
        IdleAlertReport = 184,
        AnalogInput1Report = 185,
        AnalogInput2Report = 186,
        MainPowerNormalAlert = 187,
        BackupBatteryNormalAlert = 188,
        Fuel = 195,
        CCDCameraData = 256,
        J1979 = 300,
		J1939_301 = 301,
		J1939_302 = 302,
		J1939_303 = 303,
		J1939_304 = 304,
		J1939_305 = 305,
		OBDDTC = 320,
		OBDRPM = 321,
		OBDECT = 322,
		OBDPDL = 323,
		OBDLFL = 324,
		OBDAFE = 325,
		OBDTFU = 327,
		OBDJAD = 329
    }
    /// <summary>
    /// The numbers here are dense: the plain kinds run 0 to 10 and the OBD kinds 11 to 18, and only
    /// the J1979 and J1939 base kinds reuse their EMessageID numbers 300 to 305. So OBDDTC is 11
    /// here but 320 in EMessageID, and apart from 300 to 305 a report ID does not become an
    /// extension kind by casting.
    /// </summary>
    public enum ExtendPosDataType
    {
        /// <summary>
        /// Statndard (0) is also the default value of this enum.
        /// </summary>
        Statndard = 0,
        GeoFence = 1,
        RFID = 2,
        BarCode = 3,
        EngineAlert = 4,
        SpeedAlert = 5,
        PowerAlert = 6,
        ImpactDetectedAlert = 7,
        Idle = 8,
        FUEL = 9,
        BackDistance = 10,
        J1979 = 300,
		J1939_301 = 301,
		J1939_302 = 302,
		J1939_303 = 303,
		J1939_304 = 304,
		J1939_305 = 305,
        /// <summary>
        /// Declared after the 300s but numbered from 11, right after BackDistance (10).
        /// </summary>
        OBDDTC = 11,
		OBDRPM = 12,
		OBDECT = 13,
		OBDPDL = 14,
		OBDLFL = 15,
		OBDAFE = 16,
		OBDTFU = 17,
		OBDJAD = 18
    }

    /// <summary>
    /// Field positions in the value list of a $PDSR= request, as TU1EPA_ATRequestCommand_PDSR reads
    /// them.
    /// </summary>
    public enum EU1EPA_PDSR_Postion
    {
        /// <summary>
        /// The indexes run 0 to 8, so a complete $PDSR= value list has nine entries.
        /// </summary>
        Mode = 0,
        MinimumTime = 1,
        Distance = 2,
        HeadingChange = 3,
        Destination = 4,
        Reserve = 5,
        Delay = 6,
        TimeMultiplier = 7,
        IgnoreGPS = 8
    }
    /// <summary>
    /// Field positions in the value list of a $HB= request.
    /// </summary>
    public enum EU1EPA_HB_Postion
    {
        /// <summary>
        /// $HB= takes a single value, the period, at index 0.
        /// </summary>
        Period = 0
    }
    /// <summary>
    /// Field positions in the value list of a $FUEL= request.
    /// </summary>
    public enum EU1EPA_Fuel_Postion
    {
        /// <summary>
        /// Enable comes first at index 0, then Time at index 1.
        /// </summary>
        Enable = 0,
        Time = 1
    }

    /// <summary>
    /// Field order is the marshaled order under sequential layout; SU1_PositionMsg adds HDOP,
    /// VehicleStatus and SendingTime, so the two layouts differ from Satellites on.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]                                     
    public struct SU1EPA_PositionMsg        
    {        
        public UInt64 ModemID;
        public UInt16 MessageID;
        public System.DateTime GPSTime;        
        public Single Latitude;
        public Single Longitude;
        public Int32 Altitude;        
        public Single Speed;
        public Single Direction;        
        public Int32 Odometer;          
        public Byte Satellites;            
        public Byte IOInput;
        public Byte IOOutput; 
        public Single AnalogInput1;
        public Single AnalogInput2;  
        public System.DateTime RTCTime;
        
        public TU1EPA_ExtendPosData ExtendPosData;       
                       
    }
}
