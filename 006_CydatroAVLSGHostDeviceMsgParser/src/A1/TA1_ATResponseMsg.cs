/*
 * Turns the text of an A1 device's AT command reply into typed settings: APN credentials, position
 * reporting parameters, geofence and geofence action tables, network options, an OK/ERROR command
 * result, or an unparsed body. Each constructor stores the message info and raw bytes and decodes
 * the bytes to text. It then hands that text to its class's static Parser, whose result is kept
 * for DataToString and DataToStruct. The parsers can also be called directly on a raw AT string.
 * TA1_ATResponseMsg_None keeps the bytes as they are and can write them out behind transaction,
 * encoding, type and length fields.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Cydatro.AVLS.GHost.Utility;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public class TA1_ATResponseMsg_APN : TA1_ATResponseMsg
    {
        /// <summary>
        /// Parsed APN settings, filled once in the constructor and returned as is by DataToStruct.
        /// </summary>
        private SA1_Command_APN BaseData;

        public TA1_ATResponseMsg_APN(TA1_MsgInfo msginfo, byte[] data)
        {
            // MsgInfo, Fmsg and CommandType are base-class members, set before parsing so they
            // hold values even if Parser fails.
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_APN;

            String str = "";
            // tcp and udp replies are decoded as single-byte ASCII, sms and console replies as
            // UTF-16 little-endian text; a system or any other connection type leaves str empty.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = TA1_ATResponseMsg_APN.Parser(str);
        }

        public override string DataToString()
        {
            String str = "";
            // Unlike the PDSR and geofence classes, no command-type prefix is added here.
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_APN DataToStruct()
        {
            return BaseData;
        }

        public static SA1_Command_APN Parser(string ATCommand)
        {
            // A leading '$' goes to CutString with a count of 1; a text of length 0 or 1 skips
            // this, so a lone "$" is left as it is.
            if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
                TByteArray.CutString(ref ATCommand, 1);

            String AValue = GetCommandValue(ATCommand);
            SA1_Command_APN Result = new SA1_Command_APN();
            // All three strings start as "", so none is null when the reply has too few fields.
            Result.APN = "";
            Result.password = "";
            Result.UserName = "";
            List<String> lstValue = TByteArray.divideSring(AValue, ",");
            // Fewer than three fields leaves all three empty, and fields after the third are
            // ignored; the value "internet,user,pass" gives APN internet, user name user and
            // password pass.
            if (lstValue.Count >= 3)
            {
                Result.APN = lstValue[0];
                Result.UserName = lstValue[1];
                Result.password = lstValue[2];
            }

            return Result;
        }
    }

    /// <summary>
    /// Parses the reply that carries position reporting settings as nine numeric fields.
    /// </summary>
    public class TA1_ATResponseMsg_PDSR : TA1_ATResponseMsg
    {
        private SA1_Command_PDSR BaseData;

        public TA1_ATResponseMsg_PDSR(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_PDSR;

            String str = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            // Byte.Parse and Int32.Parse exceptions from Parser come out of this constructor.
            BaseData = TA1_ATResponseMsg_PDSR.Parser(str);
        }

        public override string DataToString()
        {
            String str = "";
            str += CommandType.ToString() + ",";
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_PDSR DataToStruct()
        {
            return BaseData;
        }

        public static SA1_Command_PDSR Parser(string ATCommand)
        {
            // Result starts as the default struct, so a reply with fewer than nine fields returns
            // all-zero settings.
            SA1_Command_PDSR Result = new SA1_Command_PDSR();

            if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
                TByteArray.CutString(ref ATCommand, 1);

            String AValue = GetCommandValue(ATCommand);
            List<String> lstValue = TByteArray.divideSring(AValue, ",");

            // At least nine fields are needed, and extras are ignored. Byte.Parse throws
            // FormatException on non-numeric text and OverflowException above 255, so "300" in the
            // mode field fails the whole message.
            if (lstValue.Count >= 9)
            {
                Result.Mode = Byte.Parse(lstValue[0]);
                Result.MinimumTime = Int32.Parse(lstValue[1]);
                Result.Distance = Int32.Parse(lstValue[2]);
                Result.HeadingChange = Byte.Parse(lstValue[3]);
                Result.Destination = Byte.Parse(lstValue[4]);
                Result.Schedule = Byte.Parse(lstValue[5]);
                Result.Delay = Int32.Parse(lstValue[6]);
                Result.TimeMultiplier = Int32.Parse(lstValue[7]);
                Result.IgnoreGPS = Byte.Parse(lstValue[8]);
            }

            return Result;
        }
    }

    /// <summary>
    /// Parses a geofence reply that can hold one entry per line into an array of entries.
    /// </summary>
    public class TA1_ATResponseMsg_GF : TA1_ATResponseMsg
    {
        private SA1_Command_GF[] BaseData;

        public TA1_ATResponseMsg_GF(TA1_MsgInfo msginfo, byte[] data, UInt16 DataLength)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            // FDataLength is only stored here; parsing works from the decoded text alone.
            FDataLength = DataLength;
            CommandType = ECommandType.A1_GF;

            String str = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = TA1_ATResponseMsg_GF.Parser(str);
        }

        public override string DataToString()
        {
            String str = "";
            str += CommandType.ToString() + ",";    // 获取设备geofence数据时添加命令类型。

            for (int i = 0; i < BaseData.Length; i++)
            {
                // str already holds the command-type prefix, so a space goes before every entry,
                // the first one included, giving "A1_GF, <entry0> <entry1>".
                if (str != "")
                    str += " ";
                str += BaseData[i].DataToString();
            }
            return str;
        }

        public SA1_Command_GF[] DataToStruct()
        {
            return BaseData;

        }
        public static SA1_Command_GF[] Parser(string ATCommand)
        {
            SA1_Command_GF[] Result = null;
            if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
                TByteArray.CutString(ref ATCommand, 1);

            // The reply is split into lines on the line-feed byte 0x0A.
            byte[] b = { 0x0A };
            List<String> allline = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(b));
            List<SA1_Command_GF> res = new List<SA1_Command_GF>();

            for (int j = 0; j < allline.Count; j++)
            {
                // Each piece gets the line-feed text appended again before GetCommandValue reads
                // its value.
                allline[j] = allline[j] + TByteArray.ConvertToString(b);
                String AValue = TA1_ATResponseMsg.GetCommandValue(allline[j]);
                List<String> lstValue = TByteArray.divideSring(AValue, ",");
                // Only lines with exactly eight fields become entries, in line order; any other
                // line is skipped without error.
                if (lstValue.Count == 8)
                {
                    SA1_Command_GF tmpelement = new SA1_Command_GF();
                    tmpelement.Index = Convert.ToInt32(lstValue[0]);
                    tmpelement.Type = Convert.ToInt32(lstValue[1]);
                    tmpelement.Latitude1 = Convert.ToSingle(lstValue[2]);
                    tmpelement.Longitude1 = Convert.ToSingle(lstValue[3]);
                    // Fields 4 and 5 are read as radii when Type is 0 and as a second point
                    // otherwise. For example, "1,0,25.0,121.5,100,150,10,5" gives a circle with
                    // entry radius 100 and exit radius 150, while Type 1 would read 100 and 150 as
                    // latitude and longitude.
                    if (tmpelement.Type == 0)   //circle
                    {
                        tmpelement.Entry_Radius = Convert.ToInt32(lstValue[4]);
                        tmpelement.Exit_Radius = Convert.ToInt32(lstValue[5]);
                    }
                    else                       //polygon
                    {
                        tmpelement.Latitude2 = Convert.ToSingle(lstValue[4]);
                        tmpelement.Longitude2 = Convert.ToSingle(lstValue[5]);
                    }
                    tmpelement.MinMovement = Convert.ToInt32(lstValue[6]);
                    tmpelement.Delay = Convert.ToInt32(lstValue[7]);
                    res.Add(tmpelement);
                }
            }
            // An input with no valid line yields an empty array, never null.
            Result = res.ToArray();
            return Result;
        }
    }

    /// <summary>
    /// Parses a geofence action reply, one entry per line, into an array of entries.
    /// </summary>
    public class TA1_ATResponseMsg_GFEN : TA1_ATResponseMsg
    {
        private SA1_Command_GFEN[] BaseData;

        public TA1_ATResponseMsg_GFEN(TA1_MsgInfo msginfo, byte[] data, UInt16 DataLength)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            FDataLength = DataLength;
            CommandType = ECommandType.A1_GFEN;

            String str = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = TA1_ATResponseMsg_GFEN.Parser(str);
        }

        public override string DataToString()
        {
            String str = "";
            str += CommandType.ToString() + ",";    // 获取设备geofence执行操作数据时添加命令类型。

            for (int i = 0; i < BaseData.Length; i++)
            {
                if (str != "")
                    str += " ";
                str += BaseData[i].DataToString();
            }
            return str;
        }

        public SA1_Command_GFEN[] DataToStruct()
        {
            return BaseData;

        }
        public static SA1_Command_GFEN[] Parser(string ATCommand)
        {
            SA1_Command_GFEN[] Result = null;
            if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
                TByteArray.CutString(ref ATCommand, 1);

            byte[] b = { 0x0A };
            List<String> allline = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(b));
            List<SA1_Command_GFEN> res = new List<SA1_Command_GFEN>();
            for (int j = 0; j < allline.Count; j++)
            {
                allline[j] = allline[j] + TByteArray.ConvertToString(b);
                String AValue = TA1_ATResponseMsg.GetCommandValue(allline[j]);
                List<String> lstValue = TByteArray.divideSring(AValue, ",");
                // Only lines with exactly five fields are kept, read as index, option, action,
                // schedule and force-connection; other lines are dropped.
                if (lstValue.Count == 5)
                {
                    SA1_Command_GFEN tmpelement = new SA1_Command_GFEN();
                    tmpelement.Index = Convert.ToInt32(lstValue[0]);
                    tmpelement.Option = Convert.ToInt32(lstValue[1]);
                    tmpelement.Action = Convert.ToInt32(lstValue[2]);
                    tmpelement.Schedule = Convert.ToInt32(lstValue[3]);
                    tmpelement.Forceconnection = Convert.ToInt32(lstValue[4]);
                    res.Add(tmpelement);
                }
            }
            Result = res.ToArray();
            return Result;
        }
    }

    /// <summary>
    /// Parses the network configuration reply: roaming, auto-switch and reduce-SMS settings.
    /// </summary>
    public class TA1_ATResponseMsg_NetConfig : TA1_ATResponseMsg
    {
        private SA1_Command_Netcfg BaseData;

        public TA1_ATResponseMsg_NetConfig(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_NetConfig;

            String str = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            BaseData = TA1_ATResponseMsg_NetConfig.Parser(str);
        }

        public override string DataToString()
        {
            String str = "";
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_Netcfg DataToStruct()
        {
            return BaseData;
        }


        public static SA1_Command_Netcfg Parser(string ATCommand)
        {
            if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
                TByteArray.CutString(ref ATCommand, 1);

            String AValue = GetCommandValue(ATCommand);
            SA1_Command_Netcfg Result = new SA1_Command_Netcfg();

            List<String> lstValue = TByteArray.divideSring(AValue, ",");
            // At least three fields are needed, otherwise the default struct is returned. The
            // first two numbers are cast to enums without a range check, so an undefined number
            // such as 7 is kept as that enum value.
            if (lstValue.Count >= 3)
            {
                Result.RoamingAllowed = (SA1_Command_Netcfg.ERoamingAllowed)Int32.Parse(lstValue[0]);
                Result.AutoSwitch = (SA1_Command_Netcfg.EAutoSwitch)Int32.Parse(lstValue[1]);
                Result.ReduceSMS = Byte.Parse(lstValue[2]);
            }
            return Result;
        }
    }

    /// <summary>
    /// Reads a short status reply of the form "STATUS:COMMAND", such as "OK:APN".
    /// </summary>
    public class TA1_ATResponseMsg_CommandResult : TA1_ATResponseMsg
    {
        public enum EResult
        {
            Error = 0,
            OK = 1,
        }

        /// <summary>
        /// Command named after the colon; it keeps its default when the reply does not split into
        /// exactly two parts.
        /// </summary>
        private ECommandType FCommandKey;
        public ECommandType CommandKey
        {
            get { return FCommandKey; }
            set { FCommandKey = value; }
        }

        /// <summary>
        /// Initialised before the constructor body runs, so any reply Parser does not recognise
        /// leaves Error.
        /// </summary>
        private EResult FResult = EResult.Error;
        private String BaseData;

        public TA1_ATResponseMsg_CommandResult(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.CommandResult;

            String str = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            // The decoded text is kept word for word, and DataToString returns it unchanged.
            BaseData = str;
            Parser(str, ref FResult, ref FCommandKey);
        }

        public static void Parser(string ATCommand, ref EResult Result, ref ECommandType FCommandKey)
        {
            char[] lines = { ':' };
            // Splitting on ':' with empty parts removed turns "OK:APN" into "OK" and "APN".
            // "OK::APN" also gives two parts, but "OK:APN:X" gives three and changes neither
            // result.
            String[] strSplitLine = ATCommand.Split(lines, StringSplitOptions.RemoveEmptyEntries);
            if (strSplitLine.Length == 2)
            {
                // Status words are compared exactly and case-sensitively; "ok" matches neither
                // case and leaves Result as it was passed in.
                switch (strSplitLine[0])
                {
                    case "OK":
                        Result = EResult.OK;
                        break;
                    case "ERROR":
                        Result = EResult.Error;
                        break;
                }
                // The key is looked up even when the status word was not recognised.
                FCommandKey = TA1_MsgParse.GetCommandType(strSplitLine[1]);
            }
        }

        public override string DataToString()
        {
            return BaseData;
        }

    }

    public class TA1_ATResponseMsg_None : TA1_ATResponseMsg
    {
        private byte[] BodyMsg;

        /// <summary>
        /// This constructor sets only the body; MsgInfo, Fmsg and CommandType keep their defaults.
        /// </summary>
        public TA1_ATResponseMsg_None(byte[] body)
        {
            BodyMsg = body;
        }

        public TA1_ATResponseMsg_None(TA1_MsgInfo msginfo, byte[] data, UInt16 DataLength)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            FDataLength = DataLength;
            CommandType = ECommandType.none;
            BodyMsg = data;
        }

        public override string DataToString()
        {
            string str = TByteArray.ConvertToString(BodyMsg);
            return str;
        }

        /// <summary>
        /// Frames the body as an A1 response: the transaction ID through GetBytesSequela, then
        /// encoding byte 1 and type byte 1 (which TA1_Header_GPRS.GetMsgType reads as
        /// A1_ResponseMsg), then a two-byte length and the body.
        /// </summary>
        public byte[] Get_ATResponseMsg(ushort TransactionID)
        {
            MemoryStream fmsg = new MemoryStream();
            BinaryWriter Write = new BinaryWriter(fmsg);
            // The length is cast to ushort, so a body of 70000 bytes would be recorded as 4464.
            ushort length = (ushort)BodyMsg.Length;
            Write.Write(TByteArray.GetBytesSequela(TransactionID));
            Write.Write((byte)1);
            Write.Write((byte)1);  //Response Msg
            // BitConverter writes the length in the machine's byte order, low byte first on a
            // little-endian host.
            Write.Write(BitConverter.GetBytes(length));
            Write.Write(BodyMsg);

            return fmsg.ToArray();
        }

    }
}
