/*
 * Chooses and builds the typed A1 position message for an incoming body. MakePositionMsg asks
 * GetMessageID for the message ID, matches it against EPositionMsg_MsgType, and constructs the
 * derived class for that kind; several IDs share one class. GetMessageID reads binary TCP/UDP
 * bodies one way and comma-separated text from SMS or the console another. The base class holds
 * the modem ID, message ID, data length and position type, and Get_BinaryMsgAck answers with the
 * GPRS header's transaction ID.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System;
using System.Collections.Generic;
using System.Net.Sockets;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public abstract class TA1_PositionMsg : TBaseMsg
    {
        protected UInt64 FModemID;
        protected UInt16 FMessageID;
        protected UInt16 FDataLength;
        /// <summary>
        /// The property exposes only a getter, so outside code can read this value but only this
        /// class or derived classes can assign it.
        /// </summary>
        protected EPositionMsg_MsgType FPosMsgType;


        
        public TA1_PositionMsg()
        {

        }
        public TA1_BinaryAck Get_BinaryMsgAck()    
        {
            // The casts assume MsgInfo is a TA1_MsgInfo whose Header is a TA1_Header_GPRS; any
            // other type throws.
            TA1_BinaryAck Ack = TA1_BinaryAck.MakeBinaryAck(((TA1_Header_GPRS)((TA1_MsgInfo)MsgInfo).Header).FTransactionID);
            return Ack; 
        }

        public UInt64 ModemID 
        {
            get { return FModemID; }
            set { FModemID = value; }
        }
        public UInt16 MessageID
        {
            get { return FMessageID;}
            set { FMessageID = value;}
        }
        public UInt16 DataLength
        {
            get { return FDataLength;}
            set { FDataLength = value;}
        }
        public EPositionMsg_MsgType PosMsgType
        {
            get { return FPosMsgType;}
        }

        public static UInt16 GetMessageID(Byte[] data, EMsgConnectionType conntype)
        {
            switch (conntype)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // A 64-bit value is read and discarded before the 16-bit value returned as the
                    // message ID. Because data arrives by value, any reassignment made by these
                    // ref calls stays inside this method, and MakePositionMsg still passes its own
                    // reference to the constructor.
                    TByteArray.UInt64ConvertSequela(ref data);
                    return TByteArray.UInt16ConvertSequela(ref data);
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // Text bodies are decoded as UTF-16 little-endian and must split into at least
                    // 14 comma-separated fields; the ID is field 8, counted from zero.
                    // UInt16.Parse throws on a non-numeric field or one above 65535.
                    string txtmsg = Encoding.Unicode.GetString(data);
                    List<string> msgvalue = TByteArray.divideSring(txtmsg, ",");
                    if (msgvalue.Count >= 14)
                    {
                        return UInt16.Parse(msgvalue[8]);
                    }
                    break;
            }
            // Text with fewer than 14 fields, and any connection type not listed, give an ID of 0,
            // which the switch below treats like any other ID.
            return 0;
        }

        public static TA1_PositionMsg MakePositionMsg(TA1_MsgInfo msginfo, Byte[] data)
        {
            switch (GetMessageID(data, msginfo.ConnectionType))
            {
                // Standard position, bread crumb and delete-block IDs all share
                // TA1_PositionMsg_MsgPos.
                case (UInt16)EPositionMsg_MsgType.PStandardPosition:
                    return new TA1_PositionMsg_MsgPos(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PBreadCrumb:
                    return new TA1_PositionMsg_MsgPos(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PDeleteMsgBlock:
                    return new TA1_PositionMsg_MsgPos(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PRFIDMsg:
                    return new TA1_PositionMsg_RFID(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PBarCodeMsg:
                    return new TA1_PositionMsg_BarCode(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PEngineStartAlert:
                    return new TA1_PositionMsg_EngineAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PSpeedSetAlert1:
                    return new TA1_PositionMsg_SpeedAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PSpeedSetAlert2:
                    return new TA1_PositionMsg_SpeedAlert(msginfo, data);
                // The external power, power restored, backup battery, backup battery restored and
                // power-on IDs all go to TA1_PositionMsg_PowerAlert.
                case (UInt16)EPositionMsg_MsgType.PExternalPowerAlert:
                    return new TA1_PositionMsg_PowerAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PExternalPowerRestoredAlert:
                    return new TA1_PositionMsg_PowerAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PBackUpBattteryAlert:
                    return new TA1_PositionMsg_PowerAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PBackUpBattteryRestoredAlert:
                    return new TA1_PositionMsg_PowerAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PPowerOn:
                    return new TA1_PositionMsg_PowerAlert(msginfo, data);
                // The three impact IDs share TA1_PositionMsg_ImpactDetectedAlert.
                case (UInt16)EPositionMsg_MsgType.PImpactDetectedAlert:
                    return new TA1_PositionMsg_ImpactDetectedAlert(msginfo, data);    
                case (UInt16)EPositionMsg_MsgType.PImpactIgnitionAlert:
                    return new TA1_PositionMsg_ImpactDetectedAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PImpactMotionAlert:
                    return new TA1_PositionMsg_ImpactDetectedAlert(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PExitIdleAlert:
                    return new TA1_PositionMsg_Idle(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PIdleAlert:
                    return new TA1_PositionMsg_Idle(msginfo, data);
                // The inside, outside and attenuation geofence IDs share TA1_PositionMsg_Geofence.
                case (UInt16)EPositionMsg_MsgType.PInsideGeofenceAlert:
                    return new TA1_PositionMsg_Geofence(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.POutGeofenceAlert:
                    return new TA1_PositionMsg_Geofence(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PAttenuationGeofenceAlert:
                    return new TA1_PositionMsg_Geofence(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PHeartBeatMsg:
                    return new TA1_PositionMsg_MsgHeartBeat(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PFUELMsg:
                    return new TA1_PositionMsg_FUEL(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PJBusCCD:
                    return new TA1_PositionMsg_MsgCCD(msginfo, data);
                case (UInt16)EPositionMsg_MsgType.PJBusCANBox:
                    return new TA1_PositionMsg_CanBox(msginfo, data);
                default:
                    // IDs matching no case, including 0 when no member has that value, are parsed
                    // as TA1_PositionMsg_MsgPos rather than rejected.
                    return new TA1_PositionMsg_MsgPos(msginfo, data);
            }
        }
    }
}
