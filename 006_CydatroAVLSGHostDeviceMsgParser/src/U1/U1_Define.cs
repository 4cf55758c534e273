/*
 * Defines the U1 numbering: command codes, header, report, message and position-message kinds,
 * request kinds, report message IDs, extension-data kinds and the position record. Several of
 * these tables share numbers rather than names: EMsgID and EMessageID agree at 0xab and 0x100,
 * EMsgID and ExtendPosDataType at 0x16, and all three at 300. The position record gathers the fix,
 * I/O bytes, analog inputs and three timestamps, and carries one TU1_ExtendPosData for
 * report-specific data.
 */
using System;
using System.Runtime.InteropServices;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// The codes are sparse, not consecutive (1, 2, 4, 8, 9, 10 and so on); U1EPA's ECommandType
    /// gives each name the same number.
    /// </summary>
    public enum ECommandType
    {
        none = 0,
        U1_ModemID = 1,
        U1_Hosts = 2,
        U1_IPType = 4,
        U1_NetConfig = 8,
        U1_GPRSEN = 9,
        U1_HeartBeat = 10,
        U1_SMSDST = 14,
        U1_PDSR = 28,
        U1_Getpds = 29,
        U1_GF = 45,
        U1_GFEN = 46,
        U1_GetCAM = 65,
        U1_Fuel = 67,
        U1_APN = 68,
        U1_FormatType = 69,
        U1_SCHED = 70,
        U1_PWRM = 71,
        U1_OBDMODE = 72,
        U1_OBDRPT = 73,
        U1_IGN = 74,
        U1_IGNEN = 75,
        U1_OBDGDTC = 76,
        U1_Garmin = 80,
        /// <summary>
        /// Here 98 is CommandResult, and this enum has no BinaryCommand member.
        /// </summary>
        CommandResult = 98,
        FreeCommand = 99
    }

    public enum EHeadeType
    {
        none,
        U1_GPRS,
        U1_SMS,
        U1_Console,
        U1_System
    }

    public enum EMsgReportType
    {
        none,
        Position,
        GeoFence,
        RFID
    }

    /// <summary>
    /// The implicit values run from 0 (none) to 7 (U1_Garmin).
    /// </summary>
    public enum EMsgType
    {
        none,
        U1_RequestMsg,
        U1_ResponseMsg,
        U1_PositionMsg,
        U1_Acknowledgement,
        U1_TextMsg,
        U1_ErrorResponse,
        U1_Garmin
    }

    public enum EPositionMsg_MsgType
    {
        none,
        GPSMsg,
        HeartBeatMsg,
        CCDMsg
    }

    public enum ERequestType
    {
        none,
        Query,
        Setting
    }

    /// <summary>
    /// Members without a value count up from the one before. Input1Alert to Input7Alert are 12 to
    /// 18, FTPDownloadFail to FileUpdateFail are 60 to 62, and PowerUpAlert (160) to
    /// BatteryPowerFailureAlret are 160 to 169.
    /// </summary>
    public enum EMessageID
    {
        GetPosition,
        LogPosition,
        TrackingPosition,
        ignitionAlert = 11,
        Input1Alert,
        Input2Alert,
        Input3Alert,
        Input4Alert,
        Input5Alert,
        Input6Alert,
        Input7Alert,
        RFID = 0x15,
        BarcodeReport = 0x23,
        FTPDownloadReport = 0x3b,
        FTPDownloadFail,
        FileUpdateReport,
        FileUpdateFail,
        PowerUpAlert = 160,
        EngineAlert,
        HighSpeedAlert,
        HighSpeedReport,
        GeoFenceEntryAlert,
        GeoFenceExitAlert,
        MainPowerLowAlert,
        MainPowerFailureAlert,
        BatteryPowerLowAlert,
        BatteryPowerFailureAlret,
        /// <summary>
        /// From 0xab (171) the list counts on to BackupBatteryNormalAlert at 188, so
        /// MotionDetectionAlert is 179 and ImpactDetectionAlert is 180; 170 has no member.
        /// </summary>
        HeartBeat = 0xab,
        GPSFailureAlert,
        GPSAntennaFailureAlert,
        HomeAlert,
        MainPowerRestoredAlert,
        BatteryPowerRestored,
        TowAlert,
        GPSModuleFailureAlert,
        MotionDetectionAlert,
        ImpactDetectionAlert,
        PreImpactDataAlert,
        PostImpactDataAlert,
        IdleAlert,
        IdleAlertReport,
        AnalogInput1Report,
        AnalogInput2Report,
        MainPowerNormalAlert,
        BackupBatteryNormalAlert,
        Fuel = 0xc3,
        /// <summary>
        /// 0x100 is 256, one past the byte range, so this ID does not fit in a single byte.
        /// </summary>
        CCDCameraData = 0x100,
        J1979 = 300,        
        J1939_301 = 301,        
        J1939_302 = 302,        
        J1939_303 = 303,
        J1939_304 = 304,
        J1939_305 = 305,
        /// <summary>
        /// The OBD IDs leave 326 and 328 without a member.
        /// </summary>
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
    /// Message IDs of U1 position reports as MakePositionMsg reads them (a ushort). The values
    /// are those of EMessageID where the same report stands there: 0 to 2 plain positions, 0xa1
    /// to 0xb8 alerts, 0xab heartbeat, 0xc3 fuel, 0x100 camera data. The IButton (0x16) and
    /// temperature-sensor (0xdd) IDs follow ExtendPosDataType, and the OBD groups use the J1979
    /// (300, 320), J1939 (301-305, 340-347) and J1708 (308-310, 360-366) ranges of that enum.
    /// </summary>
    public enum EMsgID
    {
        U1_MsgPos = 0,
        U1_LongMsgPos = 1,
        U1_PartialMsgPos = 2,
        U1_RFID = 0x15,
        U1_ImmobilizerUnreg = 0x16,
        U1_ImmobilizerReg = 0x17,
        U1_BarCodeData = 0x23,
        U1_FueldChangedAlert = 0xa1,
        U1_SpeedAlert = 0xa2,
        U1_GeofenceEntry = 0xa4,
        U1_GeofenceExit = 0xa5,
        U1_ReeferBatteryLowAlert = 0xa6,
        U1_ReeferBatteryLowPowerCorrupt = 0xa7,
        U1_VehicleBatteryLowAlert = 0xa8,
        U1_BackupBatteryLowAlert = 0xa9,
        U1_Heartbeat = 0xab,
        U1_UnitLowPowerRestore = 0xaf,
        U1_ImpactDetectedAlert = 0xb4,
        U1_ImpactDetectedLowMagnitudeAlert = 0xb5,
        U1_ImpactDetectedHighMagnitudeAlert = 0xb6,
        U1_IdleStarted = 0xb7,
        U1_IdleEnded = 0xb8,
        U1_FUELL = 0xc3,
        U1_AmbientTemperature = 0xdd,
        U1_TemperatureSensor1 = 0xde,
        U1_TemperatureSensor2 = 0xdf,
        U1_TemperatureSensor3 = 0xe0,
        U1_GeoCCD_FAKE = 0x100,
        /// <summary>
        /// Matching against ExtendPosDataType goes by number, and the names differ: 300 is
        /// J1979_300 there, and 308 to 310 are J1708_308 to J1708_310 there, though they are named
        /// J1939 here.
        /// </summary>
        U1_J1708 = 300,
        U1_J1939_OBD_Base1 = 301,
        U1_J1939_OBD_Base2 = 302,
        U1_J1939_OBD_Base3 = 303,
        U1_J1939_OBD_Base4 = 304,
        U1_J1939_OBD_Base5 = 305,
        U1_J1939_MIL = 308,
        U1_J1939_LFL = 309,
        U1_J1939_RPM = 310,
        U1_J1708_OBDDTC = 320,
        U1_J1939OBD_DTC = 340,
        U1_J1939OBD_RPM = 341,
        U1_J1939OBD_ECT = 342,
        U1_J1939OBD_PDL = 343,
        U1_J1939OBD_LFL = 344,
        U1_J1939OBD_AFE = 345,
        U1_J1939OBD_TFU = 346,
        U1_J1939OBD_JAD = 347,
        U1_J1708OBD_DTC = 360,
        U1_J1708OBD_RPM = 361,
        U1_J1708OBD_ECT = 362,
        U1_J1708OBD_PDL = 363,
        U1_J1708OBD_LFL = 364,
        U1_J1708OBD_AFE = 365,
        U1_J1708OBD_TFU = 366
    }

    /// <summary>
    /// Message ID written into the heartbeat reply; the same number as EMessageID.HeartBeat.
    /// </summary>
    public enum EMessage_ID
    {
        Heartbeat = 0xab
    }

    /// <summary>
    /// Kind of the id in a reply header; the heartbeat reply writes fvdt_ModemID + 1, which is 2,
    /// the message type byte of a position report (TU1_Header_GPRS).
    /// </summary>
    public enum EIdType
    {
        fvdt_ModemID = 1
    }

    /// <summary>
    /// Geofence shape in SU1_Command_GF.Type; 0 is a circle, as in the A1 geofence reply.
    /// </summary>
    public enum EGHost_GF_Type
    {
        Circle = 0,
        Polygon = 1
    }

    /// <summary>
    /// These are not the same numbers as U1EPA's ExtendPosDataType: here GeoFence is 2 and FUEL is
    /// 10, while there they are 1 and 9, so a value cannot be cast from one enum to the other.
    /// </summary>
    public enum ExtendPosDataType
    {
        none = 0,
        ReportExtra = 1,
        GeoFence = 2,
        RFID = 3,
        BarCode = 4,
        EngineAlert = 5,
        SpeedAlert = 6,
        PowerAlert = 7,
        ImpactDetectedAlert = 8,
        Idle = 9,
        FUEL = 10,
        /// <summary>
        /// 0x16 is 22 and 0xdd is 221; every value from IButton on also appears as a report ID in
        /// EMsgID, while the values 1 to 10 do not.
        /// </summary>
        IButton = 0x16,
        TemperatureSensor = 0xdd,
        J1979_300 = 300,        
        J1979_OBDDTC = 320,
		J1939_301 = 301,        
		J1939_302 = 302,        
		J1939_303 = 303,        
		J1939_304 = 304,
		J1939_305 = 305,
        J1939_OBDDTC = 340,
		J1939_OBDRPM = 341,        
		J1939_OBDECT = 342,        
		J1939_OBDPDL = 343,        
		J1939_OBDLFL = 344,        
		J1939_OBDAFE = 345,        
		J1939_OBDTFU = 346,
        J1939_OBDJAD = 347,
        J1708_308 = 308,        
        J1708_309 = 309,        
        J1708_310 = 310,
        J1708_OBDDTC = 360,
		J1708_OBDRPM = 361,        
		J1708_OBDECT = 362,        
		J1708_OBDPDL = 363,        
		J1708_OBDLFL = 364,        
		J1708_OBDAFE = 365,        
		J1708_OBDTFU = 366,
    }

    /// <summary>
    /// Sequential layout keeps the fields in declared order for marshaling, so adding or moving a
    /// field changes that layout.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct SU1_PositionMsg
    {
        /// <summary>
        /// ModemID is a 64-bit unsigned value; MessageID is 16-bit, wide enough for report IDs
        /// above 255 such as 0x100 and the 300s.
        /// </summary>
        public UInt64 ModemID;
        public UInt16 MessageID;
        public System.DateTime GPSTime;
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
        public System.DateTime RTCTime;
        public System.DateTime SendingTime;

        public TU1_ExtendPosData ExtendPosData;

    }
}
