/*
 * Parses P1 device messages and builds outgoing P1 AT commands. TP1_MsgParse.AnalysisMsg reads the
 * header through TP1_MsgInfo and cuts off the body. It then hands the body to a handler chosen by
 * message type: MakeResponseMsg and MakePositionMsg pick a concrete class from a command key or
 * message ID, while text, error and acknowledgement bodies go straight to their constructors.
 * Command keys are looked up in DP1_CommandList, whose array positions decide the ECommandType
 * returned, so GetCommandType and the list must stay in the same order. Outgoing requests go the
 * other way: a subclass supplies ToATCommand, and Get_RequestMsg frames that text for TCP/UDP, SMS
 * or console.
 */
using System;
using System.Collections.Generic;

using Cydatro.AVLS.GHost.Utility.ByteStr;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
	#region GeoFence Structure
    /// <summary>
    /// Holds the five integer settings of a geofence alert. DataToString joins them with commas in
    /// declaration order, for example 2,1,0,3,1. CompareTo returns true only when all five fields
    /// are equal; it gives no ordering.
    /// </summary>
    public struct SP1_Command_GeoFenceAlertEnable
    {
        public int Index ;
        public int Option ;
        public int Action ;
        public int Schedule ;
        public int Forceconnection ;
        public string DataToString()
        {
            string str = "";
            str += Index.ToString() + ",";
            str += Option.ToString() + ",";
            str += Action.ToString() + ",";
            str += Schedule.ToString() + ",";
            str += Forceconnection.ToString();

            return str;
        }
        public bool CompareTo(SP1_Command_GeoFenceAlertEnable P1_Command_GeoFenceAlertEnable)
        {
            if (P1_Command_GeoFenceAlertEnable.Index == Index &&
                P1_Command_GeoFenceAlertEnable.Option == Option &&
                P1_Command_GeoFenceAlertEnable.Action == Action &&
                P1_Command_GeoFenceAlertEnable.Schedule == Schedule &&
                P1_Command_GeoFenceAlertEnable.Forceconnection == Forceconnection)
            {
                return true;
            }
            else return false;
        }

    }

    /// <summary>
    /// Holds a clock reading as six bytes. DataToString writes them as
    /// hour,minute,seconds,year,month,day, so the time parts come before the date parts. CompareTo
    /// is field-by-field equality.
    /// </summary>
    public struct SP1_PosCommand_Heartbeat
    {
        public byte RTCHour;
        public byte RTCMinute;
        public byte RTCSeconds;
        public byte RTCYear;
        public byte RTCMonth;
        public byte RTCDay;
        public string DataToString()
        {
            string str = "";
            str += RTCHour.ToString() + ",";
            str += RTCMinute.ToString()+ ",";
            str += RTCSeconds.ToString()+ ",";
            str += RTCYear.ToString() + ",";
            str += RTCMonth.ToString()+ ",";
            str += RTCDay.ToString();

            return str;
        }
        public bool CompareTo(SP1_PosCommand_Heartbeat P1_PosCommand_Heartbeat)
        {
            if (P1_PosCommand_Heartbeat.RTCHour == RTCHour &&
                P1_PosCommand_Heartbeat.RTCMinute== RTCMinute &&
                 P1_PosCommand_Heartbeat.RTCSeconds == RTCSeconds &&
                P1_PosCommand_Heartbeat.RTCYear == RTCYear &&
                P1_PosCommand_Heartbeat.RTCMonth == RTCMonth &&
                P1_PosCommand_Heartbeat.RTCDay == RTCDay)
            {
                return true;
            }
            else return false;
        }
    }
    #endregion
	#region Locome

    public struct SP1_Command_GPS1
    {
        public UInt64 ModemID;
        public DateTime Time;
        public string DataToString()
        {
            string str = "";
            str += ModemID.ToString() + ",";

            // The modem ID and time are joined as ID,yyMMddHHmmss. The year is cut to two digits
            // and sub-second parts are dropped, and an hour of 7 with minute 5 prints as 07 and
            // 05.
            str += Time.ToString("yyMMddHHmmss");
            return str;
        }
        public bool CompareTo(SP1_Command_GPS1 P1_Command_GPS1)
        {
            // Times are compared by Ticks, so two values that differ only in DateTimeKind still
            // count as equal.
            if (P1_Command_GPS1.ModemID == ModemID &&
                P1_Command_GPS1.Time.Ticks == Time.Ticks)
                return true;
            else return false;
        }

    }
    #endregion

    #region Extension Message
    /// <summary>
    /// Carries a single geofence index, and DataToString returns just that number.
    /// </summary>
    public struct SP1_ExtPositionMsg_GeoFence
    {
        public byte GeoFenceIndex;
        public string DataToString()
        {
            string str = "";

            str += GeoFenceIndex.ToString();

            return str;
        }
    }

    #endregion

    #region MsgType
    /// <summary>
    /// P1 定位器消息類型
    /// </summary>
    public class TP1_MsgType : TMsgType
    {
        /// <summary>
        /// Set once at construction and exposed read-only, so AnalysisMsg can switch on it after
        /// casting the header's TMsgType.
        /// </summary>
        private EMsgType FMsgType;
        public TP1_MsgType(EMsgType type)
        {
            FMsgType = type;
        }
        public EMsgType MsgType
        {
            get { return FMsgType; }
        }
    }
    #endregion

    #region Msg Parser
    /// <summary>
    /// P1 PROTOCOL MESSAGE PARSER
    /// </summary>
    public class TP1_MsgParse : TMsgParse
    {
        public TP1_MsgParse()
        {
            // Tags this parser instance as the P1 parser through the base-class field.
            FMsgParserType = EMsgParserType.MsgParser_P1;
        }

        /// <summary>
        /// Returns an array with at most one message. The header size from TP1_MsgInfo decides
        /// where the body starts, and everything after it is copied into bodydata and passed to the
        /// chosen factory or constructor. A message type without a case, or a factory that returns
        /// null, gives an empty array.
        /// </summary>
        public override TBaseMsg[] AnalysisMsg(byte[] data, EMsgConnectionType ConnectionType)
        {
            List<TBaseMsg> collist = new List<TBaseMsg>();

            TP1_MsgInfo msginfo = new TP1_MsgInfo(data, ConnectionType);

            byte[] bodydata = TByteArray.GetBytes(data, msginfo.Header.GetHeadSize(), data.Length - msginfo.Header.GetHeadSize());
            // The cast assumes the header's GetMsgType returns a TP1_MsgType; any other TMsgType
            // throws InvalidCastException here.
            TP1_MsgType _msgtype =(TP1_MsgType)msginfo.Header.GetMsgType();

            TBaseMsg _msg = null;

            switch (_msgtype.MsgType)
            {
                case EMsgType.P1_RequestMsg:
                    _msg = TP1_ATRequestCommand.MakeATRequestCommand(msginfo, bodydata);
                    break;
                case EMsgType.P1_ResponseMsg:
                    _msg = TP1_ATResponseMsg.MakeResponseMsg(msginfo, bodydata);
                    break;
                case EMsgType.P1_PositionMsg:
                    _msg = TP1_PositionMsg.MakePositionMsg(msginfo, bodydata);
                    break;
                case EMsgType.P1_TextMsg:
                    _msg = new TP1_TextMsg(msginfo, bodydata);
                    break;
                case EMsgType.P1_ErrorResponse:
                    _msg = new TP1_ErrorResponse_Message(msginfo, bodydata);
                    break;
                case EMsgType.P1_Acknowledgement:
                    _msg = new TP1_Acknowledgement(msginfo, bodydata);
                    break;
            }

            if (_msg != null) collist.Add(_msg);

            return collist.ToArray();
        }

        /// <summary>
        /// Input: Command key
        /// </summary>
        public static ECommandType GetCommandType(string comstr)
        {
            // Linear search of DP1_CommandList in which the matching position, not the string,
            // selects the result: position 1 MODID gives P1_ModemID and position 30 SGFSET gives
            // P1_SGFSet. The input is upper-cased first, so hb and HB both match. Position 0 holds
            // the empty string, so an empty key reaches the default case and yields FreeCommand,
            // while a key not in the list yields none.
            for (int i = 0; i <= DP1_CommandList.Length - 1; i++)
            {
                if (DP1_CommandList[i].CompareTo(comstr.ToUpper()) == 0)
                {
                    switch (i)
                    {

                        case 1:
                            return ECommandType.P1_ModemID;
                        case 2:
                            return ECommandType.P1_Hosts;
                        case 3:
                            return ECommandType.P1_Port;
                        case 4:
                            return ECommandType.P1_IPType;
                        case 5:
                            return ECommandType.P1_PWD;

                        case 6:
                            return ECommandType.P1_SMSDST;
                        case 7:
                            return ECommandType.P1_APN;
                        case 8:
                            return ECommandType.P1_NetConfig;
                        case 9:
                            return ECommandType.P1_SMSVIP;
                        case 10:
                            return ECommandType.P1_URL;
                        case 11:
                            return ECommandType.P1_Batl;

                        case 12:
                            return ECommandType.P1_Pkey;
                        case 13:
                            return ECommandType.P1_Gkey;
                        case 14:
                            return ECommandType.P1_Skey;
                        case 15:
                            return ECommandType.P1_SOS;
                        case 16:
                            return ECommandType.P1_Motion;

                        case 17:
                            return ECommandType.P1_Down;
                        case 18:
                            return ECommandType.P1_GPSS;
                        case 19:
                            return ECommandType.P1_GF;
                        case 20:
                            return ECommandType.P1_SGF;
                        case 21:
                            return ECommandType.P1_GPS1;

                        case 22:
                            return ECommandType.P1_IMEI;
                        case 23:
                            return ECommandType.P1_SMSGP;
                        case 24:
                            return ECommandType.P1_HB;
                        case 25:
                            return ECommandType.P1_PWON;
                        case 26:
                            return ECommandType.P1_AGPS;
                        case 27:
                            return ECommandType.P1_ALT;
                        case 28:
                            return ECommandType.P1_GPSMSG;

                        case 29:
                            return ECommandType.P1_PDSR;

                        case 30:
                            return ECommandType.P1_SGFSet;


                        default:
                            return ECommandType.FreeCommand;

                    }
                }


            }
            return ECommandType.none;

        }

        /// <summary>
        /// Command keys indexed to match the case labels in GetCommandType. Inserting, removing or
        /// reordering an entry shifts every later mapping. The empty first entry occupies position
        /// 0, which has no case of its own.
        /// </summary>
        public static string[] DP1_CommandList = new string[]
		{
            "",
            "MODID",

            "HOSTS",
            "PORT",
            "IPTYPE",
            "PWD",
            "SMSDST",
            "APN",
            "NETCFG",
            "SMSVIP",
            "URL",
            "BATL",

            "PKEY",
            "GKEY",
            "SKEY",
            "SOS",
            "MOTION",

            "DOWN",
            "GPSS",
            "GF",
            "SGF",
            "GPS1",

            "IMEI",
            "SMSGP",
            "HB",
            "PWON",
            "AGPS",
            "ALT",
            "GPSMSG",

            "PDSR" ,

            "SGFSET"
        };

    }
    #endregion

	#region P1 AT function set
    /// <summary>
    /// P1 T/G AT Command Set
    /// </summary>
    public abstract class TP1_ATRequestMsg : TBaseMsg
    {
        /// <summary>
        /// Stays none until a subclass or caller sets CommandType.
        /// </summary>
        protected ECommandType  FCommandType =ECommandType.none;
        protected ERequestType FRequestType = ERequestType.Query;

        public TP1_ATRequestMsg()
        { 
        }

        public ECommandType CommandType
        {
            get { return FCommandType; }
            set { FCommandType = value; }
        }
        /// <summary>
        /// Extracts the key with GetCommandkey and maps it through the shared command list, so
        /// AT$PORT=5000 gives PORT and then P1_Port.
        /// </summary>
        public static ECommandType GetCommandType(string command)
        {
            string key = GetCommandkey(command);
            return TP1_MsgParse.GetCommandType(key);
        }
        /// <summary>
        /// Takes the text after the first $ and then the part before the first =. For AT$HOSTS=host
        /// the $ is at 2, leaving HOSTS=host, and = at 5 gives HOSTS. A command with no $ leaves
        /// the key empty and returns empty. The = must sit at position 2 or later of the remainder,
        /// so one-letter keys also return empty.
        /// </summary>
        public static string GetCommandkey(string command)
        {
            string commandkey = "";
            int index = command.IndexOf("$");
            if (index > -1)
            {
                commandkey = command.Substring(index + 1, command.Length - (index + 1));
            }
            index = commandkey.IndexOf("=");
            if (index > 1)
            {
                commandkey = commandkey.Substring(0 , index);
                return commandkey;
            }
            else return "";

        }        
        /// <summary>
        /// Supplies the AT text that Get_RequestMsg encodes for each connection type.
        /// </summary>
        public abstract string ToATCommand();

        /// <summary>
        /// Frames the ToATCommand output for the link type. TCP and UDP get a six-byte prefix
        /// followed by the ASCII text. SMS gets the text as UTF-16 little-endian bytes
        /// (Encoding.Unicode), and console gets ASCII followed by CR LF. Any other type returns
        /// null.
        /// </summary>
        public virtual byte[] Get_RequestMsg(UInt16 TransactionID,EMsgConnectionType type)
        {
            switch (type)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] data1 = System.Text.Encoding.ASCII.GetBytes(ToATCommand());
                    // Layout: bytes 0-1 hold the transaction ID, bytes 2-3 the fixed values 1 and
                    // 0, bytes 4-5 the payload length, then the payload. For TransactionID 0x1234
                    // and a 10-character command the result is 12 34 01 00 00 0A followed by the
                    // 10 text bytes, 16 bytes in all.
                    byte[] totaldata = new byte[6 + data1.Length];
                    ushort datasize = (ushort)data1.Length;
                    byte[] sizebyte = BitConverter.GetBytes(datasize);
                    byte[] tranbyte = BitConverter.GetBytes(TransactionID);
                    // BitConverter yields the host's byte order, so taking index 1 before index 0
                    // writes the high byte first on a little-endian host. The length at bytes 4-5
                    // is written the same way.
                    totaldata[0] = tranbyte[1];
                    totaldata[1] = tranbyte[0];

                    totaldata[2] = 1;
                    totaldata[3] = 0;
                    totaldata[4] = sizebyte[1];
                    totaldata[5] = sizebyte[0];
                    int i = 0;
                    for (; i <= data1.Length - 1; i++)
                    {
                        totaldata[i + 6] = data1[i];
                    }
                    return totaldata;
                case EMsgConnectionType.sms:
                    string s = ToATCommand();
                    byte[] d = System.Text.Encoding.Unicode.GetBytes(s);
                    return d;
                case EMsgConnectionType.console:
                    s = ToATCommand();
                    d = System.Text.Encoding.ASCII.GetBytes(s);

                    byte[] data = new byte[d.Length + 2];
                    d.CopyTo(data, 0);
                    // CR LF ends the line for the console link.
                    data[d.Length] = 0x0D;
                    data[d.Length + 1] = 0x0A;
                    return data;
                default:
                    return null;
            }

            
        }
    }

    /// <summary>
    /// P1 AT RESPONSE MESSAGE
    /// </summary>
    public abstract class TP1_ATResponseMsg : TBaseMsg
    {
        protected ECommandType FCommandType = ECommandType.none;

        protected UInt16 FDataLength;
        /// <summary>
        /// Raw body bytes, also exposed through the msg property.
        /// </summary>
        public byte[] Fmsg;

        protected TP1_ATResponseMsg()
        {

        }
        protected virtual void AnlysisMsgBody(byte[] data)
        {
        }
        public byte[] msg
        {
            get
            {
                return Fmsg;
            }
        }
        /// <summary>
        /// A body starting with OK or ERROR is a command result. Bodies shorter than 2 characters
        /// skip this check.
        /// </summary>
        public static ECommandType GetCommandtype(string Bodystr)
        {
            if (Bodystr.Length >= 2)
            {
                if (Bodystr.Substring(0, 2).CompareTo("OK") == 0 ||
                    (Bodystr.Length >= 5 && Bodystr.Substring(0, 5).CompareTo("ERROR") == 0))
                {
                    return ECommandType.CommandResult;
                }
            }

            // Otherwise the key before = is trimmed and upper-cased before the list lookup, so
            // $pwd =1 gives PWD. The body must not be empty, since GetCommandkey reads its first
            // character.
            string key = GetCommandkey(Bodystr).Trim();

            return TP1_MsgParse.GetCommandType(key.ToUpper());
        }

        /// <summary>
        /// Decodes the body to text only to choose the command type, then passes the byte array to
        /// the matching response class. Every type GetCommandType can return has a case here.
        /// FreeCommand, none, and connection types other than the four handled all fall to
        /// TP1_ATResponseMsg_None.
        /// </summary>
        public static TBaseMsg MakeResponseMsg(TP1_MsgInfo msginfo, byte[] data)
        {

            ECommandType _cmdtype = ECommandType.none;
            string bodystr;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // For TCP and UDP the length field is read through
                    // TByteArray.UInt16ConvertSequela, which takes data by ref. Both the text
                    // decoded next and the array given to the constructor below are whatever data
                    // holds after that call.
                    UInt16 datalen = TByteArray.UInt16ConvertSequela(ref data);
                    bodystr = System.Text.Encoding.ASCII.GetString(data);
                    _cmdtype = GetCommandtype(bodystr);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // SMS and console bodies are decoded as UTF-16 little-endian, with no length
                    // field taken off first.
                    bodystr = System.Text.Encoding.Unicode.GetString(data);
                    _cmdtype = GetCommandtype(bodystr);                   
                    break;

            }

            switch (_cmdtype)
            {
                case ECommandType.P1_ModemID:
                    return new TP1_ATResponseMsg_ModemID(msginfo, data);
                case ECommandType.P1_Hosts:
                    return new TP1_ATResponseMsg_Hosts(msginfo, data);
                case ECommandType.P1_Port:
                    return new TP1_ATResponseMsg_Port(msginfo, data);
                case ECommandType.P1_IPType:
                    return new TP1_ATResponseMsg_IPType(msginfo, data);
                case ECommandType.P1_PWD:
                    return new TP1_ATResponseMsg_PWD(msginfo, data);
                case ECommandType.P1_SMSDST:
                    return new TP1_ATResponseMsg_SMSDST(msginfo, data);
                case ECommandType.P1_APN:
                    return new TP1_ATResponseMsg_APN(msginfo, data);

                case ECommandType.P1_Batl:
                    return new TP1_ATResponseMsg_Batl(msginfo, data);
                case ECommandType.P1_Down:
                    return new TP1_ATResponseMsg_Down(msginfo, data);
                case ECommandType.P1_Gkey:
                    return new TP1_ATResponseMsg_GKey(msginfo, data);
                case ECommandType.P1_Pkey:
                    return new TP1_ATResponseMsg_PKey(msginfo, data);
                case ECommandType.P1_Skey:
                    return new TP1_ATResponseMsg_SKey(msginfo, data);
                case ECommandType.P1_GPSS:
                    return new TP1_ATResponseMsg_GPSS(msginfo, data);
                case ECommandType.P1_Motion:
                    return new TP1_ATResponseMsg_Motion(msginfo, data);
                case ECommandType.P1_NetConfig:
                    return new TP1_ATResponseMsg_NetConfig(msginfo, data);
                case ECommandType.P1_SMSVIP:
                    return new TP1_ATResponseMsg_SMSVIP(msginfo, data);
                case ECommandType.P1_SOS:
                    return new TP1_ATResponseMsg_SOS(msginfo, data);
                case ECommandType.P1_URL:
                    return new TP1_ATResponseMsg_URL(msginfo, data);

                case ECommandType.P1_GF:
                    return new TP1_ATResponseMsg_GF(msginfo, data);



                case ECommandType.P1_GPS1:
                    return new TP1_ATResponseMsg_GPS1(msginfo, data);

                case ECommandType.P1_IMEI:
                    return new TP1_ATResponseMsg_IMEI(msginfo, data);
                case ECommandType.P1_SMSGP:
                    return new TP1_ATResponseMsg_SMSGP(msginfo, data);
                case ECommandType.P1_HB:
                    return new TP1_ATResponseMsg_HB(msginfo, data);
                case ECommandType.P1_PWON:
                    return new TP1_ATResponseMsg_PWON(msginfo, data);
                case ECommandType.P1_ALT:
                    return new TP1_ATResponseMsg_ALT(msginfo, data);
                case ECommandType.P1_GPSMSG:
                    return new TP1_ATResponseMsg_GPSMSG(msginfo, data);
                case ECommandType.P1_AGPS:
                    return new TP1_ATResponseMsg_AGPS(msginfo, data);

                case ECommandType.P1_PDSR:
                    return new TP1_ATResponseMsg_PDSR(msginfo, data);

                case ECommandType.P1_SGF:
                    return new TP1_ATResponseMsg_SGF(msginfo, data);
                case ECommandType.P1_SGFSet:
                    return new TP1_ATResponseMsg_SGFSet(msginfo, data);
                case ECommandType.CommandResult:
                    return new TP1_ATResponseMsg_CommandResult(msginfo, data);

                default:
                    return new TP1_ATResponseMsg_None(msginfo, data);

            }
        }
        public ECommandType CommandType
        {
            get { return FCommandType; }
            set { FCommandType = value; }
        }
        /// <summary>
        /// Returns the text before the first =, skipping a leading $. $PORT=5000 gives PORT (= at
        /// 5, Substring(1, 4)), and PORT=5000 gives PORT too. The = must be at position 2 or later,
        /// so a body with no = or with = at 0 or 1 returns empty.
        /// </summary>
        public static string GetCommandkey(string data)
        {

            string CommandValue = GetCommandValue(data);

            string commandkey = "";
            int index;
            
            if (data[0] == '$')
            {
                index = data.IndexOf("=");
                if (index > 1)
                {
                    commandkey = data.Substring(1, index - 1);
                    return commandkey;
                }
            }
            else
            {
                index = data.IndexOf("=");
                if (index > 1)
                {
                    commandkey = data.Substring(0, index);
                    return commandkey;
                }
            }
            return "";

        }
        /// <summary>
        /// Returns the text after the first =. If either end mark is missing, everything after = is
        /// returned. If the 0x0D mark follows = and the 0x0A mark comes right after it, the value
        /// stops before 0x0D. Any other layout, or a body without =, returns empty. For example, =
        /// at 4, 0x0D at 9 and 0x0A at 10 give Substring(5, 4). Only the first occurrence of each
        /// mark is checked.
        /// </summary>
        public static string GetCommandValue(string data)
        {
           

            string Value = "";

            int index = data.IndexOf("=");
            if (index < 0) return "";

            byte[] endmark1=new byte [] {0x0D}, endmark2=new byte[]{0x0A};
            int end1 = data.IndexOf(TByteArray.ConvertToString(endmark1));
            int end2 = data.IndexOf(TByteArray.ConvertToString(endmark2));
            
            if (end1 == -1 || end2 ==-1)
            {                
                Value = data.Substring(index+1);
                return Value;    
            }
            else if(end1 >index && end1+1==end2)
            {
                Value = data.Substring(index+1, end1 - (index+1));
                return Value; 
            }
            


            return "";
        }

      
    }

    /// <summary>
    /// p1 定位內容訊息
    /// </summary>
    public abstract class TP1_PositionMsg : TBaseMsg
    {
        protected UInt64 FModemID;
        protected UInt16 FMessageID;
        protected UInt16 FDataLength;

        protected EPositionMsg_MsgType FPosMsgType;
        public TP1_PositionMsg()
        { }
        /// <summary>
        /// Builds an acknowledgement that echoes the transaction ID of the header this message
        /// arrived with. MsgInfo must be a TP1_MsgInfo whose header is a TP1_Header_GPRS; otherwise
        /// the casts throw InvalidCastException.
        /// </summary>
        public TP1_BinaryAck Get_BinaryMsgAck()
        {
            TP1_BinaryAck msgack = TP1_BinaryAck.MakeBinaryAck(((TP1_Header_GPRS)((TP1_MsgInfo)this.MsgInfo).Header).FTransactionID);
            return msgack;
        }

        public UInt64 ModemID
        {
            get { return FModemID; }
            set { FModemID = value; }
        }

        public UInt16 MessageID
        {
            get { return FMessageID; }
            set { FMessageID = value; }
        }

        public ushort DataLength
        {
            get { return FDataLength; }
            set { FDataLength = value; }
        }

        /// <summary>
        /// Read-only here, so only subclasses can set FPosMsgType.
        /// </summary>
        public EPositionMsg_MsgType PosMsgType
        {
            get { return FPosMsgType; }
        }
        /// <summary>
        /// Finds the message ID that selects the position class. For TCP and UDP it reads an
        /// eight-byte modem ID and then a two-byte message ID with the Sequela helpers. Because
        /// data is a by-value parameter, their ref updates rebind only this local and the caller's
        /// variable still holds its array. For SMS and console the UTF-16 text is split on commas
        /// and field 8 is parsed, which needs at least 14 fields; otherwise the result is 0.
        /// </summary>
        public static ushort GetMessageID(byte[] data, EMsgConnectionType conntype)
        {
            switch (conntype)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    UInt64 modemid = TByteArray.UInt64ConvertSequela(ref data);
                    UInt16 messageid = TByteArray.UInt16ConvertSequela(ref data);
                    return messageid;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string bodystr = System.Text.Encoding.Unicode.GetString(data);

                    List<string> strlist = TByteArray.divideSring(bodystr, ",");
                    if (strlist.Count >= 14)
                    {
                        // UInt16.Parse throws FormatException or OverflowException if field 8 is
                        // not a whole number from 0 to 65535.
                        return UInt16.Parse((strlist[8]));
                    }
                    break;

            }
            return 0;
        }
        /// <summary>
        /// The geofence IDs INOUTGEOFENCE and GEOFENCEINDEX map to TP1_PositionMsg_Geofence, and
        /// HEARTBEAT maps to TP1_PositionMsg_MsgHeartBeat. Every other ID, including 0 and unknown
        /// values, gives TP1_PositionMsg_MsgPos. The caller's data reference, not the local one
        /// rebound inside GetMessageID, goes to the constructor.
        /// </summary>
        public static TP1_PositionMsg MakePositionMsg(TP1_MsgInfo msginfo, byte[] data)
        {
            switch (GetMessageID(data, msginfo.ConnectionType))
            {
                case (int)EP1_PosMsg.ALT:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.GPSLOST:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.GPSRESOTRE:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.BT:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.SOS:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.MOTION:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.DOWN:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.IN:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.OUT:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.GPSTIMEOUT:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.HEARTBEATPOS:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.INOUTGEOFENCE:
                    return new TP1_PositionMsg_Geofence(msginfo, data);
                case (int)EP1_PosMsg.GEOFENCEINDEX:
                    return new TP1_PositionMsg_Geofence(msginfo, data);
                case (int)EP1_PosMsg.HEARTBEAT:
                    return new TP1_PositionMsg_MsgHeartBeat(msginfo, data);
                case (int)EP1_PosMsg.PORTRECONNECT:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
                case (int)EP1_PosMsg.PDOP:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);


                default:
                    return new TP1_PositionMsg_MsgPos(msginfo, data);
            }
        }

    }

    public abstract class TP1_ATRequestCommand : TBaseMsg
    {
        protected ECommandType FCommandType = ECommandType.none;
        protected UInt16 FDataLength;
        public byte[] Fmsg;

        public ECommandType CommandType
        {
            get { return FCommandType; }
            set { FCommandType = value; }
        }

        public TP1_ATRequestCommand()
        { 
        }
        public static TP1_ATRequestCommand MakeATRequestCommand(TP1_MsgInfo msginfo, byte[] data)
        {

            // The body is copied into a buffer of at least 512 bytes, so shorter bodies are
            // followed by zero bytes.
            byte[] _data = new byte[Math.Max(512, data.Length)];

            data.CopyTo(_data, 0);
            TByteArray.UInt16ConvertSequela(ref _data);//DataLen

            string commandStr;
            commandStr = TByteArray.ConvertToString(_data);

            string commandkey = GetCommandkey(commandStr);
            ECommandType CommandType = TP1_MsgParse.GetCommandType(commandkey);

            return null;
        }
        /// <summary>
        /// Expects the $ at position 2, as in AT$, and returns the text from position 3 up to the
        /// first =. AT$GPSS=1 gives GPSS (= at 7, Substring(3, 4)). Input shorter than three
        /// characters throws IndexOutOfRangeException, and other layouts return empty.
        /// </summary>
        public static string GetCommandkey(string data)
        {
            string commandkey = "";
            if (data[2] == '$')
            {
                int index = data.IndexOf("=");
                if (index > 2)
                {
                    commandkey = data.Substring(3, index - 3);
                    return commandkey;
                }
            }
            return "";

        }
        /// <summary>
        /// Splits the text after the first = on commas, so AT$HB=1,30 gives 1 and 30. With no =,
        /// IndexOf returns -1 and the whole string is split.
        /// </summary>
        public static List<string> GetCommandValue(string data)
        { 
            string Value="";
            
            int index = data.IndexOf("=");
            Value = data.Substring(index + 1, data.Length - (index + 1));
            
            return TByteArray.divideSring(Value, ",");

        }
    }
    #endregion
}
