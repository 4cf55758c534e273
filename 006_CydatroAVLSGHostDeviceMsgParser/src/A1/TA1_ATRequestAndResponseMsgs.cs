/*
 * Builds the AT command text sent to A1 devices and parses the text of their replies into command
 * structs. Each request class stores a command type, a request kind and sometimes a data struct.
 * Its ToATCommand joins "AT$", the command name looked up in TA1_MsgParse.DA1_CommandList by the
 * command type's numeric value, and then a suffix chosen by the request kind: "?" for Query, or
 * "=" followed by the struct's values for Setting. Each response class keeps the received bytes in
 * Fmsg and decodes them as text, using ASCII for tcp/udp and UTF-16 (Encoding.Unicode) for
 * sms/console. It passes that text to its static Parser, which drops a leading '$' and fills the
 * struct that DataToStruct returns. Parsing runs inside the constructor, so a value that is not a
 * number makes the Parse call throw there.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.IO;

using Cydatro.AVLS.GHost.Utility;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// $As Request
    /// AT Command user want to query/setting parameter
    /// *it is different between A1 TCP/UDP and AT command
    /// </summary>
    public class TA1_ATRequestMsg_ModemID:TA1_ATRequestMsg
    {
        /// <summary>
        /// Keeps its default value when the query-only constructor is used; the Query branch of
        /// ToATCommand never reads it.
        /// </summary>
        private SA1_Command_ModemID BaseData;

        /// <summary>
        /// Request for query
        /// </summary>
        public TA1_ATRequestMsg_ModemID(ERequestType type)
        {
            CommandType = ECommandType.A1_ModemID;
            FRequestType = type;
        }
        public TA1_ATRequestMsg_ModemID(SA1_Command_ModemID Value,ERequestType type)
        {
            BaseData = Value;
            CommandType = ECommandType.A1_ModemID;
            FRequestType = type;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public override string ToATCommand()
        {
            // For Query this gives "AT$<name>?" and for Setting "AT$<name>=<ModemID>". A request
            // type other than these two leaves only the command name.
            string Result = "AT$" + TA1_MsgParse.DA1_CommandList[(int)ECommandType.A1_ModemID];
            switch (FRequestType)
            {
                case ERequestType.Query:
                    Result += "?";
                    break;
                case ERequestType.Setting:
                    // Only the modem ID is sent here, while the other Setting forms send the text
                    // returned by their struct's DataToString.
                    Result += "=" + BaseData.ModemID.ToString();
                    break;
            }
            return Result;
        }
    }

    //AT# HOSTS COMMAND
    public class TA1_ATRequestMsg_Hosts:TA1_ATRequestMsg
    {
        private SA1_Command_Hosts BaseData;

        public TA1_ATRequestMsg_Hosts(ERequestType type)
        {
            BaseData.Index = 0;
            BaseData.IPAddress = new IPAddress(0);
            CommandType = ECommandType.A1_Hosts;
            FRequestType = type;
        }
        public TA1_ATRequestMsg_Hosts(SA1_Command_Hosts Value, ERequestType type)
        {
            BaseData = Value;
            CommandType = ECommandType.A1_Hosts;
            FRequestType = type;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public override string ToATCommand()
        {
            string Result = "AT$" + TA1_MsgParse.DA1_CommandList[(int)ECommandType.A1_Hosts];
            switch (FRequestType)
            {
                case ERequestType.Query:
                    Result +="?";
                    break;
                case ERequestType.Setting:
                    // The text after '=' is whatever SA1_Command_Hosts.DataToString produces, so
                    // that method sets the format of a host setting.
                    Result += "=" + BaseData.DataToString();
                    break;
            }
            return Result;
        }
    }

    //AT$HeartBeat
    public class TA1_ATRequestMsg_HeartBeat:TA1_ATRequestMsg
    {
        private SA1_Command_HeartBeat BaseData;
        /// <summary>
        /// Request for query
        /// </summary>
        public TA1_ATRequestMsg_HeartBeat(ERequestType type)
        {
            FRequestType = type;
            CommandType = ECommandType.A1_HeartBeat;
        }
        public TA1_ATRequestMsg_HeartBeat(SA1_Command_HeartBeat Value,ERequestType type)
        {
            BaseData = Value;
            FRequestType = type;
            CommandType = ECommandType.A1_HeartBeat;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public override string ToATCommand()
        {
            string Result = "AT$" + TA1_MsgParse.DA1_CommandList[(int)ECommandType.A1_HeartBeat];
            switch (FRequestType)
            {
                case ERequestType.Query:
                    Result += "?";
                    break;
                case ERequestType.Setting:
                    Result += "=" + BaseData.DataToString();
                    break;
            }
            return Result;
        }
    }

    //AT$PDSR
    //Single Query Request
    public class TA1_ATRequestMsg_PDSR:TA1_ATRequestMsg
    {
        private SA1_Command_PDSR BaseData;
        
        public TA1_ATRequestMsg_PDSR(ERequestType type)
        {
            CommandType = ECommandType.A1_PDSR;
            FRequestType = type;
        }
        public TA1_ATRequestMsg_PDSR(SA1_Command_PDSR Value,ERequestType type)
        {
            BaseData = Value;
            CommandType = ECommandType.A1_PDSR;
            FRequestType = type;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public override string ToATCommand()
        {
            string Result = "AT$" + TA1_MsgParse.DA1_CommandList[(int)ECommandType.A1_PDSR];
            switch (FRequestType)
            {
                case ERequestType.Query:
                    Result += "?";
                    break;
                case ERequestType.Setting:
                    Result += "=" + BaseData.DataToString();
                    break;
            }
            return Result;
        }
    }
    //AT$Getpds
    public class TA1_ATRequestMsg_Getpds:TA1_ATRequestMsg
    {
        private SA1_Command_Getpds BaseData;

        /// <summary>
        /// Both constructors set the request type to Setting, so ToATCommand always takes the '='
        /// branch for this command.
        /// </summary>
        public TA1_ATRequestMsg_Getpds()
        {
            FRequestType = ERequestType.Setting;
            CommandType = ECommandType.A1_Getpds;
        }
        public TA1_ATRequestMsg_Getpds(SA1_Command_Getpds Value)
        {
            BaseData = Value;
            FRequestType = ERequestType.Setting;
            CommandType = ECommandType.A1_Getpds;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public override string ToATCommand()
        {
            string Result = "AT$" + TA1_MsgParse.DA1_CommandList[(int)ECommandType.A1_Getpds];
            switch (FRequestType)
            {
                // Query would add nothing and give the bare "AT$<name>", but neither constructor
                // selects it.
                case ERequestType.Query:break;
                case ERequestType.Setting:
                    Result += "=" + BaseData.Option.ToString();
                    // The duration and time fields are sent only when Year is above zero. For
                    // example, Option 2 with Year 0 gives "AT$<name>=2". With Year 24 the code
                    // appends ",<Duration>,24,<Month>,<Day>,<Hour>,<Minute>" in that order.
                    if (BaseData.Year > 0)
                        Result += "," + BaseData.Duration.ToString() + "," + BaseData.Year.ToString() + "," + BaseData.Month.ToString() + "," + BaseData.Day.ToString() + "," + BaseData.Hour.ToString() + "," + BaseData.Minute.ToString();
                    break;
            }
            return Result;
        }
    }

    public class TA1_ATRequestMsg_GetCAM : TA1_ATRequestMsg
    {
        private SA1_Command_GetCAM BaseData;

        /// <summary>
        /// This is the only constructor, and it sets the request type to Setting, so the command
        /// always carries "=" and the struct's text.
        /// </summary>
        public TA1_ATRequestMsg_GetCAM(SA1_Command_GetCAM Value)
        {
            BaseData = Value;
            CommandType = ECommandType.A1_GetCAM;
            FRequestType = ERequestType.Setting;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public override string ToATCommand()
        {
            string Result = "AT$" + TA1_MsgParse.DA1_CommandList[(int)ECommandType.A1_GetCAM];
            switch (FRequestType)
            {
                case ERequestType.Query:
                    break;
                case ERequestType.Setting:
                    Result += "=" + BaseData.DataToString();
                    break;
            }
            return Result;
        }
    }
    /// <summary>
    /// 不確定型之AT Command
    /// </summary>
    public class TA1_ATRequestMsg_FreeCommand:TA1_ATRequestMsg
    {
        private string FCommand;
        /// <summary>
        /// The text is stored as given, and ToATCommand returns it unchanged, with no "AT$" prefix
        /// or command name added. FRequestType is not set here.
        /// </summary>
        public TA1_ATRequestMsg_FreeCommand(string Command)
        {
            FCommand = Command;
            CommandType = ECommandType.FreeCommand;
        }
        public override string DataToString()
        {
            string Result = "";
            Result += FCommand.ToString();
            return Result;
        }
        public override string ToATCommand()
        {
            return FCommand;
        }
    }
    /// <summary>
    /// 122/176 Garmin Data Forwarding
    /// AT Command：AT$SNDGA="HEXData"
    /// </summary>
    public class TA1_ATRequestMsg_Garmin : TA1_ATRequestMsg
    {
        private byte[] FGarminData;
        public TA1_ATRequestMsg_Garmin(byte[] GarminData)
        {
            FGarminData = GarminData;
            CommandType = ECommandType.A1_Garmin;
        }
        public override string DataToString()
        {
            string Result = "";
            Result += TByteArray.ConverBytesToHex(FGarminData);
            return Result;
        }
        public override string ToATCommand()
        {
            // The text form sends the payload as uppercase-or-lowercase hex text as produced by
            // TByteArray.ConverBytesToHex, placed after the "AT$SNDGA=" prefix.
            return "AT$SNDGA=" + TByteArray.ConverBytesToHex(FGarminData);
        }

        public override byte[] ToBinary(Encoding TextEncoding)
        {
            // Unlike ToATCommand, this form puts the raw payload bytes after the prefix instead of
            // their hex text. The prefix is encoded with the caller's TextEncoding.
            MemoryStream FStream = new MemoryStream();
            BinaryWriter FBinaryWriter = new BinaryWriter(FStream);
            byte[] HeadByte = TextEncoding.GetBytes("AT$SNDGA=");
            FBinaryWriter.Write(HeadByte);
            FBinaryWriter.Write(FGarminData);
            return FStream.ToArray();
        }
    }

    /// <summary>
    /// $As ModemID Response
    /// </summary>
    public class TA1_ATResponseMsg_ModemID : TA1_ATResponseMsg
    {
        private SA1_Command_ModemID BaseData;

        /// <summary>
        /// The constructor stores the received bytes and parses them at once. A value that is not
        /// an unsigned 64-bit number makes UInt64.Parse throw from here.
        /// </summary>
        public TA1_ATResponseMsg_ModemID(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_ModemID;
            string Temp = "";
            // tcp and udp replies are decoded as ASCII, and sms and console replies as UTF-16. Any
            // other connection type leaves Temp empty before Parser runs.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Temp = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    Temp = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = Parser(Temp);
        }

        public override string DataToString()
        {
            // Returns the received bytes converted to text, not the parsed ModemID.
            string Result = TByteArray.ConvertToString(Fmsg);
            return Result;
        }

        public SA1_Command_ModemID DataToStruct()
        {
            return BaseData;
        }

        public static SA1_Command_ModemID Parser(string ATCommand)
        {
            // A leading '$' is removed only when more text follows it. GetCommandValue then takes
            // the value part, which must parse as an unsigned 64-bit number.
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$')) TByteArray.CutString(ref ATCommand, 1);
            string Data = GetCommandValue(ATCommand);
            return new SA1_Command_ModemID { ModemID = UInt64.Parse(Data) };
            
        }
    }

    /// <summary>
    /// AT# HOSTS Response
    /// AT# HOSTS COMMAND
    /// </summary>
    public class TA1_ATResponseMsg_Hosts:TA1_ATResponseMsg
    {
        private SA1_Command_Hosts[] BaseData;

        public TA1_ATResponseMsg_Hosts(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_Hosts;
            string Temp = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Temp = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    Temp = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = Parser(Temp);
        }

        public override string DataToString()
        {
            string Result = "";
            // Result starts with the command type name and a comma. Because of that, the Result !=
            // "" test below is always true, and each host that is listed gets a space before it.
            Result += CommandType.ToString() + ",";
            for (int i = 0; i < BaseData.Length; i++)
            {
                // Slots with a null IPAddress are the ones Parser left unfilled because their line
                // did not have four fields, so they are left out.
                if (BaseData[i].IPAddress != null)
                {
                    if (Result != "")
                        Result += " ";
                    Result += BaseData[i].DataToString();
                }
            }
            return Result;
        }

        public SA1_Command_Hosts[] DataToStruct()
        {
            return BaseData;
        }

        public static SA1_Command_Hosts[] Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$')) TByteArray.CutString(ref ATCommand, 1);
            SA1_Command_Hosts[] Result;
            // The reply has one host per line. It is split on line feed (0x0A), and each line gets
            // its own array slot whether or not it parses.
            byte[] cn = new byte[] { 0x0A };
            //切分換行
            List<string> HostList = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(cn));
            Result = new SA1_Command_Hosts[HostList.Count];
            for (int i = 0; i < HostList.Count; i++)
            {
                // Adds back the line feed that the split removed, so each line reaches
                // GetCommandValue with its terminator.
                HostList[i] = HostList[i] + TByteArray.ConvertToString(cn);
                List<string> DataList = TByteArray.divideSring(GetCommandValue(HostList[i]), ",");
                if (DataList.Count == 4)
                {
                    Result[i].Index = Int32.Parse(DataList[0]);
                    Result[i].FQDN = Int32.Parse(DataList[1]);
                    byte[] IPAddressBytes = new byte[4];
                    // The address needs four dot-separated parts, each from 0 to 255. Otherwise
                    // Byte.Parse or the list indexing throws.
                    List<string> IPAddress = TByteArray.divideSring(DataList[2], "."); 
                    IPAddressBytes[0] = Byte.Parse(IPAddress[0]);
                    IPAddressBytes[1] = Byte.Parse(IPAddress[1]);
                    IPAddressBytes[2] = Byte.Parse(IPAddress[2]);
                    IPAddressBytes[3] = Byte.Parse(IPAddress[3]);
                    Result[i].IPAddress = new IPAddress(IPAddressBytes);
                    Result[i].Port = UInt16.Parse(DataList[3]);
                }
            }
            return Result;
        }

        
    }

    //AT# Heartbeat
    public class TA1_ATResponseMsg_HeartBeat:TA1_ATResponseMsg
    {
        private SA1_Command_HeartBeat BaseData;

        public TA1_ATResponseMsg_HeartBeat(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_HeartBeat;
            string Temp = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Temp = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    Temp = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = Parser(Temp);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += CommandType.ToString() + ",";
            Result += BaseData.DataToString();
            return Result;
        }

        public SA1_Command_HeartBeat DataToStruct()
        {
            return BaseData;
        }

        public static SA1_Command_HeartBeat Parser(string ATCommand)
        {
            // Unlike the other parsers, this one does not call GetCommandValue. It splits the
            // whole text on commas.
            SA1_Command_HeartBeat Result =new SA1_Command_HeartBeat();
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$')) TByteArray.CutString(ref ATCommand, 1);
            List<string> DataList = TByteArray.divideSring(ATCommand, ",");
            // At least three fields are needed. For example, "60,1,30" gives Period 60, SendGPS 1
            // and AcquisitionTimeout 30. Extra fields are ignored, and with fewer than three the
            // values stay at their defaults.
            if (DataList.Count >= 3)
            {
                Result.Period = Int32.Parse(DataList[0]);
                Result.SendGPS = Int32.Parse(DataList[1]);
                Result.AcquisitionTimeout = Int32.Parse(DataList[2]);
            }
            
            return Result;
        }
    }

    //AT$IPTYPE Response
    public class TA1_ATResponseMsg_IPType:TA1_ATResponseMsg
    {
        private SA1_Command_IPType BaseData;
        public TA1_ATResponseMsg_IPType(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_IPType;
            string Temp = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Temp = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    Temp = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = Parser(Temp);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SA1_Command_IPType DataToStruct()
        {
            return BaseData;
        }

        public static SA1_Command_IPType Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$')) TByteArray.CutString(ref ATCommand, 1);
            string Data = GetCommandValue(ATCommand);
            // The number is cast to EIPType without checking that it matches a defined member, so
            // any integer that parses is kept.
            return new SA1_Command_IPType { IPType = (SA1_Command_IPType.EIPType)Int32.Parse(Data) };
            
        }
    }

    //AT$SMSDST Response
    public class TA1_ATResponseMsg_SMSDST:TA1_ATResponseMsg
    {
        private SA1_Command_SMSDST BaseData;
        public TA1_ATResponseMsg_SMSDST(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_SMSDST;
            string Temp = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Temp = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    Temp = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = Parser(Temp);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SA1_Command_SMSDST DataToStruct()
        {
            return BaseData;
        }

        public static SA1_Command_SMSDST Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$')) TByteArray.CutString(ref ATCommand, 1);
            string Data = GetCommandValue(ATCommand);
            SA1_Command_SMSDST Result = new SA1_Command_SMSDST();
            Result.Address = "";
            // The whole value text is stored as the address, with no checks on its format.
            Result.Address=Data;
            return Result;
        }
    }
}
