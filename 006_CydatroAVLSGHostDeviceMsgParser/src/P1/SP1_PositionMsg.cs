namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public enum EMsgType
    {
        none,
        P1_RequestMsg,
        P1_ResponseMsg,
        P1_PositionMsg,
        P1_Acknowledgement,
        P1_TextMsg,
        P1_ErrorResponse

    }
    /// <summary>
    /// none is 0, so a default-initialised value reads as none rather than GPSMsg.
    /// </summary>
    public enum EPositionMsg_MsgType
    {
        none,
        GPSMsg,
        HeartBeatMsg
    }
    public enum ExtendPosDataType
    {
        /// <summary>
        /// Values are fixed, not sequential: PowerAlert is 6, so values 2 to 5 map to no named
        /// member.
        /// </summary>
        none = 0,
        GeoFence = 1,
        PowerAlert = 6
    }
    public enum ERequestType
    {
        none,
        Query,
        Setting
    }
    /// <summary>
    /// Numbered settings run 1 to 30 implicitly from P1_ModemID; inserting a member shifts every
    /// later value. CommandResult, BinaryCommand and FreeCommand are pinned at 97 to 99.
    /// </summary>
    public enum ECommandType
    {
        none=0,
        P1_ModemID=1,
        P1_Hosts,
        P1_Port,
        P1_IPType,
        P1_PWD,
        P1_SMSDST,
        P1_APN,
        P1_NetConfig,
        P1_SMSVIP,
        P1_URL,
        P1_Batl,
        P1_Pkey,
        P1_Gkey,
        P1_Skey,
        P1_SOS,
        P1_Motion,
        P1_Down,        
        P1_GPSS,
        P1_GF,
        P1_SGF,
        P1_GPS1,
        P1_IMEI,
        P1_SMSGP,
        P1_HB,
        P1_PWON,
        P1_AGPS,
        P1_ALT,
        P1_GPSMSG,
        P1_PDSR,
        P1_SGFSet,
        CommandResult = 97,
        BinaryCommand=98,
        FreeCommand=99        
    }
    public enum EHeadeType
    {
        none,
        P1_GPRS,
        P1_SMS,
        P1_Console,
        P1_System
        
    }
    /// <summary>
    /// Values are report codes with gaps; a code not listed still casts to this enum but matches no
    /// name.
    /// </summary>
    public enum EMessageID
    {
        GetPosition = 0,
        LogPosition = 1,
        TrackingPosition = 2,
        GPS = 3,
        PowerOnMessage = 4,
        FirstLogMessage = 5,
        FirstPDSRDataMessage = 7,
        SosAlert = 13,
        GetpdsFromSMSVIPIndex1 = 33,
        GetpdsFromSMSVIPIndex2 = 34,
        GetpdsFromSMSVIPIndex3 = 35,
        GetpdsFromSMSVIPIndex4 = 36,
        GeoFenceEntryAlert = 164,
        GeoFenceExitAlert = 165,
        BatteryPowerLowAlert = 168,
        HeartBeat = 171,        
        SelfGeoFenceAlert = 174,
        MandownDetectionAlert = 180
        
    }
    /// <summary>
    /// Message IDs that MakePositionMsg sorts into decoders. Where EMessageID (or the U1 code
    /// table) names the same report, the value is that report code: SOS 13, geofence entry and
    /// exit 164 and 165, battery low 168, heartbeat 171, GPS failure 172, self geofence 174,
    /// motion 179, man down 180. The reports with no code there take 190 and up, in list order.
    /// </summary>
    public enum EP1_PosMsg
    {
        SOS = 13,
        IN = 164,
        OUT = 165,
        BT = 168,
        HEARTBEAT = 171,
        GPSLOST = 172,
        INOUTGEOFENCE = 174,
        MOTION = 179,
        DOWN = 180,
        ALT = 190,
        GPSRESOTRE = 191,
        GPSTIMEOUT = 192,
        HEARTBEATPOS = 193,
        GEOFENCEINDEX = 194,
        PORTRECONNECT = 195,
        PDOP = 196
    }

}
