/*
 * Turns the text a device sends back for a setting into typed values, with one class per command,
 * plus a pass-through class for bodies with no parser. Each parsing constructor keeps msginfo and
 * the raw bytes, decodes the bytes as ASCII and hands the text to the class's static Parser.
 * Parser drops a leading '$', takes the value part through GetCommandValue, splits it at commas
 * and, for GPRSEN, Hosts, HeartBeat and PDSR, fills fields only when enough parts exist. The
 * ModemID parser has no such check. The pass-through class keeps the body bytes and can frame them
 * into a reply with a transaction id and a length.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Net;
using System.IO;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATResponseMsg_ModemID : TU1EPA_ATResponseMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_ModemID BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        public TU1EPA_ATResponseMsg_ModemID(TU1EPA_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;

            CommandType = ECommandType.U1EPA_ModemID;

            string str = "";

            str = System.Text.Encoding.ASCII.GetString(data);
            // Parsing happens inside the constructor, so a malformed reply throws here and no
            // object is created.
            BaseData = Parser(str);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            // The text is built from the raw received bytes through TByteArray.ConvertToString,
            // not from the parsed BaseData.
            string str = TByteArray.ConvertToString(Fmsg);
            return str;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_Command_ModemID DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="ATCommand"></param>
        /// <returns></returns>
        public static SU1EPA_Command_ModemID Parser(string ATCommand)
        {
            SU1EPA_Command_ModemID msg = default(SU1EPA_Command_ModemID);

            // Length > 1 leaves a lone "$" untouched. A longer text such as "$ABC=5" becomes
            // "ABC=5" before GetCommandValue runs.
            if (ATCommand.Length > 1 && ATCommand[0] == '$')
                ATCommand = ATCommand.Substring(1);

            string value = GetCommandValue(ATCommand);
            // UInt64.Parse throws on empty, negative or non-numeric text, so a reply without a
            // numeric value fails the whole constructor.
            msg.ModemID = UInt64.Parse(value);
            return msg;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATResponseMsg_GPRSEN : TU1EPA_ATResponseMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_GPRSEN BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        public TU1EPA_ATResponseMsg_GPRSEN(TU1EPA_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;

            CommandType = ECommandType.U1EPA_GPRSEN;

            string str = "";

            str = System.Text.Encoding.ASCII.GetString(data);
            BaseData = Parser(str);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            string str = TByteArray.ConvertToString(Fmsg);
            return str;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_Command_GPRSEN DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="ATCommand"></param>
        /// <returns></returns>
        public static SU1EPA_Command_GPRSEN Parser(string ATCommand)
        {
            SU1EPA_Command_GPRSEN msg;

            if (ATCommand.Length > 1 && ATCommand[0] == '$')
                ATCommand = ATCommand.Substring(1);

            string value = GetCommandValue(ATCommand);
            // string.Split keeps empty entries. For example, "1," yields two parts, and int.Parse
            // of the empty second part throws FormatException.
            string[] GPRS = value.Split(new char[] { ',' });
            msg = default(SU1EPA_Command_GPRSEN);
            // With fewer than two parts, both fields stay at their defaults. Parts after the
            // second are ignored.
            if (GPRS.Length >= 2)
            {
                msg.Option = int.Parse(GPRS[0]);
                msg.Priority = int.Parse(GPRS[1]);
            }

            return msg;
        }
    }

    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATResponseMsg_Hosts : TU1EPA_ATResponseMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_Hosts[] BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        public TU1EPA_ATResponseMsg_Hosts(TU1EPA_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_Hosts;
            string str = "";

            str = System.Text.Encoding.ASCII.GetString(data);
            BaseData = Parser(str);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            string str = "";

            // Each entry is prefixed with the command type name and a comma, with no separator
            // between entries. Parser always yields exactly one entry.
            foreach (SU1EPA_Command_Hosts data in BaseData)
            {
                str += CommandType.ToString() + ",";

                str += data.DataToString();
            }
            return str;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_Command_Hosts[] DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="ATCommand"></param>
        /// <returns></returns>
        public static SU1EPA_Command_Hosts[] Parser(string ATCommand)
        {
            SU1EPA_Command_Hosts msg;
            msg = default(SU1EPA_Command_Hosts);

            if (ATCommand.Length > 1 && ATCommand[0] == '$')
                ATCommand = ATCommand.Substring(1);
            string value = GetCommandValue(ATCommand);
            List<string> command = TByteArray.divideSring(value, ",");

            // Exactly four parts are required. Three or five parts leave every field at its
            // default instead of throwing.
            if (command.Count == 4)
            {
                msg.Index = Int32.Parse(command[0]);
                msg.FQDN = Int32.Parse(command[1]);
                IPAddress ip = new IPAddress((long)0);
                // The address uses TryParse, so address text that cannot be parsed does not throw.
                // Index, FQDN and Port use Parse and do throw.
                IPAddress.TryParse(command[2], out ip);
                msg.IPAddress = ip;
                msg.Port = UInt16.Parse(command[3]);
            }

            // Parser always returns a one-element array, even when the reply did not have four
            // parts.
            return new SU1EPA_Command_Hosts[] { msg };
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATResponseMsg_HeartBeat : TU1EPA_ATResponseMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_HeartBeat BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        public TU1EPA_ATResponseMsg_HeartBeat(TU1EPA_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;

            CommandType = ECommandType.U1EPA_HeartBeat;
            string str = "";

            // The parser hands every transport's body on as single-byte text, so it is decoded as
            // ASCII. Any other connection type leaves str empty, and every field becomes 0.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
            }
            BaseData = Parser(str);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            string str = "";

            // Unlike ModemID and GPRSEN, this text is built from the parsed values and prefixed by
            // the CommandType name.
            str += CommandType.ToString() + ",";

            str += BaseData.DataToString();

            return str;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_Command_HeartBeat DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="ATCommand"></param>
        /// <returns></returns>
        public static SU1EPA_Command_HeartBeat Parser(string ATCommand)
        {
            SU1EPA_Command_HeartBeat msg;
            msg = default(SU1EPA_Command_HeartBeat);

            if (ATCommand.Length > 1 && ATCommand[0] == '$')
                ATCommand = ATCommand.Substring(1);

            string value = GetCommandValue(ATCommand);
            List<string> commands = TByteArray.divideSring(value, ",");
            // At least three parts are needed. Extra parts are ignored, and fewer leave all three
            // fields at their defaults.
            if (commands.Count >= 3)
            {
                msg.Period = Int32.Parse(commands[0]);
                msg.SendGPS = Int32.Parse(commands[1]);
                msg.AcquisitionTimeout = Int32.Parse(commands[2]);
            }
            return msg;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATResponseMsg_PDSR : TU1EPA_ATResponseMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_PDSR BaseData;
        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        public TU1EPA_ATResponseMsg_PDSR(TU1EPA_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;

            CommandType = ECommandType.U1EPA_PDSR;
            string str = "";

            str = System.Text.Encoding.ASCII.GetString(data);
            BaseData = Parser(str);
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            string str = "";

            str += CommandType.ToString() + ",";

            str += BaseData.DataToString();

            return str;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_Command_PDSR DataToStruct()
        {
            return BaseData;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="ATCommand"></param>
        /// <returns></returns>
        public static SU1EPA_Command_PDSR Parser(string ATCommand)
        {
            SU1EPA_Command_PDSR msg;
            msg = default(SU1EPA_Command_PDSR);

            if (ATCommand.Length > 1 && ATCommand[0] == '$')
                ATCommand = ATCommand.Substring(1);
            string value = GetCommandValue(ATCommand);
            List<string> commands = TByteArray.divideSring(value, ",");
            // Nine or more parts are needed. Mode, HeadingChange, Destination and Reserve are
            // parsed as bytes, so a value above 255 in any of them throws OverflowException.
            if (commands.Count >= 9)
            {
                msg.Mode = byte.Parse(commands[0]);
                msg.MinimumTime = int.Parse(commands[1]);
                msg.Distance = int.Parse(commands[2]);
                msg.HeadingChange = byte.Parse(commands[3]);
                msg.Destination = byte.Parse(commands[4]);
                msg.Reserve = byte.Parse(commands[5]);
                msg.Delay = int.Parse(commands[6]);
                msg.TimeMultiplier = int.Parse(commands[7]);
                // Only the exact text "1" gives true. "01", " 1" and "true" all give false.
                msg.IgnoreGPS = (commands[8] == "1");
            }

            return msg;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATResponseMsg_None : TU1EPA_ATResponseMsg
    {
        /// <summary>
        /// Raw body bytes, used both for display and for framing in Get_ATResponseMsg.
        /// </summary>
        private Byte[] BodyMsg;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="body"></param>
        public TU1EPA_ATResponseMsg_None(Byte[] body)
        {
            // This constructor sets only the body. MsgInfo, FDataLength, Fmsg and CommandType are
            // not assigned here.
            BodyMsg = body;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        /// <param name="DataLength"></param>
        public TU1EPA_ATResponseMsg_None(TU1EPA_MsgInfo msginfo, Byte[] data, UInt16 DataLength)
        {
            MsgInfo = msginfo;
            FDataLength = DataLength;

            // A positive DataLength keeps that many leading bytes: 10 bytes of data with
            // DataLength 4 keep the first 4. A DataLength of 0 keeps all of data. If data is
            // shorter than DataLength, Fmsg is not assigned here.
            if (data.Length >= DataLength)
            {
                if (DataLength > 0)
                    Fmsg = TByteArray.CopyBytes(data, 0, (int)DataLength);
                else
                    Fmsg = data;
            }

            CommandType = ECommandType.none;
            // BodyMsg is taken from Fmsg, so display and framing use the same bytes the base class
            // holds.
            BodyMsg = Fmsg;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            // The bytes pass through TByteArray.ASCIIFilter in Space mode before decoding, so the
            // returned text is the filtered form and not the raw body.
            string str = System.Text.Encoding.ASCII.GetString(
                TByteArray.ASCIIFilter(BodyMsg, TByteArray.EFilterMode.Space));

            return str;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public byte[] Get_ATResponseMsg(ushort TransactionID)
        {
            System.IO.MemoryStream msgStream = new System.IO.MemoryStream();
            System.IO.BinaryWriter msgWriter = new System.IO.BinaryWriter(msgStream);

            // The cast wraps bodies of 65536 bytes or more. For example, a 70000-byte body is
            // written with a length of 4464.
            UInt16 length = (UInt16)BodyMsg.Length;
            // The frame is the transaction id, two 0x01 bytes, the 2-byte length and then the
            // body, in that order.
            msgWriter.Write(TByteArray.GetBytesSequela(TransactionID));
            msgWriter.Write((byte)0x01);
            msgWriter.Write((byte)0x01);
            // BitConverter uses the machine's byte order, little-endian on common hardware. The
            // transaction id goes through TByteArray.GetBytesSequela instead, so the two numbers
            // need not share a byte order.
            msgWriter.Write(BitConverter.GetBytes(length));
            msgWriter.Write(BodyMsg);
            return msgStream.ToArray();
        }
    }
}
