/*
 * Turns a U1 device's replies to configuration queries into typed values, with one response class
 * per setting, each derived from TU1_ATResponseMsg. Every constructor stores the message info and
 * raw bytes, decodes the bytes to text by connection type, then hands the text to its class's
 * static Parser, whose result becomes BaseData. Most Parsers drop a leading '$' and pass the text
 * through GetCommandValue; the multi-field ones then split that value on commas and fill a record
 * only when enough fields arrive, otherwise leaving defaults. DataToStruct, where present, hands
 * BaseData back, and DataToString renders it as text. The command-result class instead reads an OK
 * or ERROR reply and the command it answers, and the trouble-code class also turns hex codes into
 * letter-and-digit form.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
    namespace U1
    {
        /// <summary>
        /// GFEN => Geo-fence Enable
        /// </summary>
        public class TU1_ATResponseMsg_GFEN:TU1_ATResponseMsg
        {
            /// <summary>
            /// Always holds exactly one element, because Parser builds a one-element array whatever
            /// the reply contains.
            /// </summary>
            SU1_Command_GFEN[] BaseData;

            /// <summary>
            /// Unlike the other responses here, this one also records the DataLength argument in
            /// FDataLength; nothing in this class reads it back.
            /// </summary>
            public TU1_ATResponseMsg_GFEN(TU1_MsgInfo msginfo, byte[] data, ushort DataLength)
            {
                MsgInfo = msginfo;
                // Fmsg keeps the raw bytes as received, before any decoding.
                Fmsg = data;
                FDataLength = DataLength;
                CommandType = ECommandType.U1_GFEN;
                string data_temp = "";
                // tcp and udp bytes are read as ASCII, sms and console bytes as UTF-16
                // little-endian. Any other connection type leaves data_temp empty, and Parser then
                // runs on the empty string. A null data array makes GetString throw
                // ArgumentNullException.
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        // ASCII decoding turns any byte above 0x7F into '?', so such bytes never
                        // reach the parser as themselves.
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        // Encoding.Unicode reads two bytes per character, low byte first; an odd
                        // trailing byte decodes to a replacement character.
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                // Parsing runs inside the constructor, so a malformed reply makes the new
                // expression throw rather than produce an object.
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += CommandType.ToString()+",";
                for (int i = 0; i < BaseData.Length; i++)
                {
                    // cmd_data already holds the command name and a comma, so this test is true on
                    // every pass and each element is preceded by a space, e.g. "U1_GFEN, "
                    // followed by the element's own text.
                    if (cmd_data !="")
                        cmd_data += " ";
                    cmd_data += BaseData[i].DataToString();
                }

                return cmd_data;
            }

            public SU1_Command_GFEN[] DataToStruct()
            {
                // Returns the stored array itself, not a copy, so a caller that changes an element
                // changes this object's data too.
                return BaseData;
            }

            public static SU1_Command_GFEN[] Parser(string ATCommand)
            {
                // The Length > 1 guard means a lone "$" is left in place, and an empty string
                // skips the cut without indexing past its end.
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                // string.Split keeps empty pieces, so "1,,2,3,4" still counts as five items, and
                // Int32.Parse then throws FormatException on the empty one.
                string[] items = cmd_value.Split(',');
                SU1_Command_GFEN temp = new SU1_Command_GFEN();
                // Only exactly five fields fill the record; four or six fields leave temp as newly
                // constructed, with no error raised.
                if (items.Length == 5)
                {
                    temp.Index = Int32.Parse(items[0]);
                    temp.Option = Int32.Parse(items[1]);
                    temp.Action = Int32.Parse(items[2]);
                    temp.Schedule = Int32.Parse(items[3]);
                    temp.Forceconnection = Int32.Parse(items[4]);
                }
                // The result always has one entry, even when the reply held no usable fields.
                SU1_Command_GFEN[] GFENs = new SU1_Command_GFEN[1]{temp};
                return GFENs;
            }
        }

        public class TU1_ATResponseMsg_FormatType : TU1_ATResponseMsg
        {
            /// <summary>
            /// Set once, in the constructor, and read by DataToStruct and DataToString.
            /// </summary>
            SU1_Command_FormatType BaseData;

            public TU1_ATResponseMsg_FormatType(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_FormatType;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            /// <summary>
            /// Delegates wholly to the record's own DataToString; the command name is not prefixed,
            /// unlike the GFEN and SCHED replies.
            /// </summary>
            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_FormatType DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_FormatType Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                // The whole value must be one integer; Int32.Parse throws on anything else, such
                // as "1,2". The enum cast does no membership check, so a number EFormatType does
                // not name is stored as it is.
                SU1_Command_FormatType temp = new SU1_Command_FormatType() { FormatType=(SU1_Command_FormatType.EFormatType)Int32.Parse(cmd_value) };

                return temp;
            }
        }

        public class TU1_ATResponseMsg_OBDMODE : TU1_ATResponseMsg
        {
            SU1_Command_OBDMODE BaseData;

            public TU1_ATResponseMsg_OBDMODE(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_OBDMODE;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                // As in every class here, Parser runs in the constructor, so a reply that fails to
                // parse throws from new.
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_OBDMODE DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_OBDMODE Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                // Byte.Parse accepts only 0 to 255; "256" throws OverflowException and non-digit
                // text throws FormatException.
                SU1_Command_OBDMODE temp = new SU1_Command_OBDMODE() { byteMode = Byte.Parse(cmd_value)};

                return temp;
            }
        }

        public class TU1_ATResponseMsg_OBDRPT : TU1_ATResponseMsg
        {
            /// <summary>
            /// Always one element, since this class's Parser returns a one-element array.
            /// </summary>
            SU1_Command_OBDRPT[] BaseData;

            public TU1_ATResponseMsg_OBDRPT(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_OBDRPT;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                // A comma follows every element, so the text ends with one; a single record gives
                // its own text plus ",".
                foreach (SU1_Command_OBDRPT obdstatus in BaseData)
                {
                    cmd_data += obdstatus.DataToString() + ",";
                }


                return cmd_data;
            }

            public SU1_Command_OBDRPT[] DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_OBDRPT[] Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                List<string> items=TByteArray.divideSring(cmd_value, ",");

                // Defaults are set before the field count is checked, so a short reply yields
                // group 0, disabled, interval 0 and byteDataCollect 0.
                SU1_Command_OBDRPT temp = new SU1_Command_OBDRPT();
                temp.byteGroup = 0;
                temp.boolEnable = false;
                temp.uInterval = 0;
                temp.byteDataCollect = 0;
                // Four or more fields are enough; anything past the fourth is ignored.
                if (items.Count>=4)
                {
                    temp.byteGroup = Byte.Parse(items[0]);
                    // Only the exact text "1" enables; "0", "true" or " 1" all give false, and no
                    // exception is raised for them.
                    temp.boolEnable = (items[1] == "1" ? true : false);
                    // UInt16.Parse limits the interval to 0..65535; larger values throw
                    // OverflowException.
                    temp.uInterval = UInt16.Parse(items[2]);
                    temp.byteDataCollect = Byte.Parse(items[3]);
                }
                SU1_Command_OBDRPT[] OBDRPTs = new SU1_Command_OBDRPT[1] { temp };
                return OBDRPTs;
            }
        }

        public class TU1_ATResponseMsg_SCHED : TU1_ATResponseMsg
        {
            /// <summary>
            /// One entry per line-feed-separated piece of the reply, including pieces that fail the
            /// field check.
            /// </summary>
            SU1_Command_SCHED[] BaseData;

            public TU1_ATResponseMsg_SCHED(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_SCHED;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += CommandType.ToString() + ",";
                for (int i = 0; i < BaseData.Length; i++)
                {
                    // As in the GFEN reply, cmd_data is never empty here, so every record is
                    // preceded by a space after the "U1_SCHED," prefix.
                    if (cmd_data != "")
                        cmd_data += " ";
                    cmd_data += BaseData[i].DataToString();
                }

                return cmd_data;
            }

            public SU1_Command_SCHED[] DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_SCHED[] Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                // The separator is the single byte 0x0A, a line feed, turned into a string by
                // TByteArray.ConvertToString; the whole reply is split on it first, and on commas
                // only per piece.
                byte[] CR = { 0x0A };
                List<string> items = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(CR));
                // The array is sized to the piece count before any line is checked, so a piece
                // that fails the field test still occupies a slot holding its default values.
                SU1_Command_SCHED[] SCHEDs = new SU1_Command_SCHED[items.Count];

                for (int i = 0; i < items.Count; i++)
                {
                    // Every piece, the last one included, is passed to GetCommandValue ending with
                    // a line feed, whether or not the reply had one there.
                    items[i] = items[i] + TByteArray.ConvertToString(CR);//補回CR
                    // Only the reply's very first character was checked for '$' above; later
                    // pieces reach GetCommandValue as they are.
                    List<string> line = TByteArray.divideSring(GetCommandValue(items[i]), ",");

                    // Exactly four fields are needed: index, start time, duration and a days byte.
                    // Any other count, e.g. a blank piece, leaves that slot at its default.
                    if (line.Count == 4)
                    {
                        SCHEDs[i].nIndex = Int32.Parse(line[0]);
                        SCHEDs[i].nStartTime = Int32.Parse(line[1]);
                        SCHEDs[i].nDuration = Int32.Parse(line[2]);
                        // Byte.Parse caps byteDays at 255; larger values throw OverflowException
                        // and stop the whole parse.
                        SCHEDs[i].byteDays = Byte.Parse(line[3]);
                    }

                }
                return SCHEDs;
            }
        }

        public class TU1_ATResponseMsg_PWRM : TU1_ATResponseMsg
        {
            SU1_Command_PWRM BaseData;

            public TU1_ATResponseMsg_PWRM(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_PWRM;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_PWRM DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_PWRM Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                List<string> items = TByteArray.divideSring(cmd_value, ",");

                // All eight fields start at zero, so a reply with too few fields yields an
                // all-zero record rather than a partial one.
                SU1_Command_PWRM temp = new SU1_Command_PWRM();
                temp.byteIID = 0;
                temp.byteNoMotionD = 0;
                temp.byteNoCommD = 0;
                temp.byteLowWakeD = 0;
                temp.byteLowOnD = 0;
                temp.uLowTransD = 0;
                temp.byteVLowWakeD = 0;
                temp.byteVLowOnD = 0;
                // Eight or more fields fill the record; only the first eight are read. A parse
                // failure on any of them throws, so no record is returned half filled.
                if (items.Count >= 8)
                {
                    temp.byteIID = Byte.Parse(items[0]);
                    temp.byteNoMotionD = Byte.Parse(items[1]);
                    temp.byteNoCommD = Byte.Parse(items[2]);
                    temp.byteLowWakeD = Byte.Parse(items[3]);
                    temp.byteLowOnD = Byte.Parse(items[4]);
                    // The sixth field is the only 16-bit one here, 0..65535; the other seven are
                    // bytes, 0..255.
                    temp.uLowTransD = UInt16.Parse(items[5]);
                    temp.byteVLowWakeD = Byte.Parse(items[6]);
                    temp.byteVLowOnD = Byte.Parse(items[7]);
                }
                return temp;
            }
        }

        public class TU1_ATResponseMsg_IGN : TU1_ATResponseMsg
        {
            SU1_Command_IGN BaseData;

            public TU1_ATResponseMsg_IGN(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_IGN;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_IGN DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_IGN Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                List<string> items = TByteArray.divideSring(cmd_value, ",");

                SU1_Command_IGN temp = new SU1_Command_IGN();
                temp.byteDebounceTime = 0;
                temp.boolStatus = false;
                // Two or more fields: debounce time, then status. A shorter reply keeps 0 and
                // false.
                if (items.Count >= 2)
                {
                    temp.byteDebounceTime = Byte.Parse(items[0]);
                    // Boolean.Parse accepts only "True" or "False" in any letter case; "1" or "0"
                    // throws FormatException.
                    temp.boolStatus = Boolean.Parse(items[1]);
                }
                return temp;
            }
        }

        public class TU1_ATResponseMsg_IGNEN : TU1_ATResponseMsg
        {
            SU1_Command_IGNEN BaseData;

            public TU1_ATResponseMsg_IGNEN(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_IGNEN;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_IGNEN DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_IGNEN Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                List<string> items = TByteArray.divideSring(cmd_value, ",");

                SU1_Command_IGNEN temp = new SU1_Command_IGNEN();
                // Defaults of false and zero stand whenever the reply has fewer than four fields.
                temp.boolOption = false;
                temp.byteAction = 0;
                temp.byteSchedule = 0;
                temp.byteForceConnection = 0;
                // Four or more fields are read; the first goes through Boolean.Parse and so must
                // be spelled true or false, while the other three are bytes, 0..255.
                if (items.Count >= 4)
                {
                    temp.boolOption = Boolean.Parse(items[0]);
                    temp.byteAction = Byte.Parse(items[1]);
                    temp.byteSchedule = Byte.Parse(items[2]);
                    temp.byteForceConnection = Byte.Parse(items[3]);
                }
                return temp;
            }
        }

        public class TU1_ATResponseMsg_IPType : TU1_ATResponseMsg
        {
            SU1_Command_IPType BaseData;

            public TU1_ATResponseMsg_IPType(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_IPType;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_IPType DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_IPType Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);

                // Same single-integer rule as the format-type reply: the whole value is one
                // integer, cast to EIPType without a range check.
                SU1_Command_IPType temp = new SU1_Command_IPType() { IPType = (SU1_Command_IPType.EIPType)Int32.Parse(cmd_value) };

                return temp;
            }
        }

        public class TU1_ATResponseMsg_SMSDST : TU1_ATResponseMsg
        {
            SU1_Command_SMSDST BaseData;

            public TU1_ATResponseMsg_SMSDST(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_SMSDST;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_SMSDST DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_SMSDST Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);
                // The whole value becomes the address with no splitting or trimming, so commas or
                // spaces in it are kept.
                SU1_Command_SMSDST temp = new SU1_Command_SMSDST() { Address = cmd_value };

                return temp;
            }
        }

        public class TU1_ATResponseMsg_NetConfig : TU1_ATResponseMsg
        {
            SU1_Command_Netcfg BaseData;

            public TU1_ATResponseMsg_NetConfig(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_NetConfig;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_Netcfg DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_Netcfg Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                string cmd_value = GetCommandValue(ATCommand);
                // temp is not filled field by field first, so a reply with fewer than three fields
                // returns it as newly constructed.
                SU1_Command_Netcfg temp=new SU1_Command_Netcfg();

                List<string> items = TByteArray.divideSring(cmd_value, ",");
                // Three or more fields: roaming, auto-switch, then the reduce-SMS byte; extra
                // fields are ignored.
                if (items.Count >= 3)
                {
                    // Enum casts accept any integer, so values that ERoamingAllowed or EAutoSwitch
                    // do not name pass through unchanged.
                    temp.RoamingAllowed = (SU1_Command_Netcfg.ERoamingAllowed)Int32.Parse(items[0]);
                    temp.AutoSwitch = (SU1_Command_Netcfg.EAutoSwitch)Int32.Parse(items[1]);
                    temp.ReduceSMS = Byte.Parse(items[2]);

                }

                return temp;
            }
        }

        public class TU1_ATResponseMsg_CommandResult : TU1_ATResponseMsg
        {
            /// <summary>
            /// Holds the command this reply answers; the inherited CommandType stays CommandResult.
            /// </summary>
            ECommandType FCommandType;
            /// <summary>
            /// The decoded reply text, kept unparsed and returned as is by DataToString.
            /// </summary>
            string BaseData;
            /// <summary>
            /// Starts as Error, so a reply that Parser cannot read reports Error.
            /// </summary>
            EResult FResult = EResult.Error;

            public enum EResult
            {
                Error = 0,
                OK = 1
            }

            public TU1_ATResponseMsg_CommandResult(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.CommandResult;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = data_temp;
                // Parser writes into these fields through ref; its parameter named CommandType is
                // that ref, so the inherited CommandType keeps the value set above.
                Parser(data_temp, ref FResult, ref FCommandType);
            }

            public static void Parser(string ATCommand, ref EResult Result, ref ECommandType CommandType)
            {
                char[] trandchar = { ':' };
                // RemoveEmptyEntries drops empty pieces, so "OK::GFEN" still gives two items,
                // while "OK:GFEN:1" gives three. No leading '$' is removed in this class.
                string[] item = ATCommand.Split(trandchar, StringSplitOptions.RemoveEmptyEntries);

                // Exactly two pieces are required; any other count leaves Result and CommandType
                // as they were passed in.
                if (item.Length == 2)
                {
                    // The match is exact and case sensitive; a first piece such as "ok" or "$OK"
                    // leaves Result unchanged, yet CommandType is still set from the second piece.
                    switch (item[0])
                    {
                        case "OK":
                            Result = EResult.OK;
                            break;
                        case "ERROR":
                            Result = EResult.Error;
                            break;
                    }

                    // The second piece is passed on with no trimming, so any line ending still in
                    // the text goes with it.
                    CommandType = TU1_MsgParse.GetCommandType(item[1]);
                }
            }

            public override string DataToString()
            {
                return BaseData;
            }

        }

        public class TU1_ATResponseMsg_APN : TU1_ATResponseMsg
        {
            /// <summary>
            /// Filled once by Parser; its strings are never null, as Parser starts them empty.
            /// </summary>
            SU1_Command_APN BaseData;

            public TU1_ATResponseMsg_APN(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_APN;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                cmd_data += BaseData.DataToString();


                return cmd_data;
            }

            public SU1_Command_APN DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_APN Parser(string ATCommand)
            {
                if (ATCommand.Length > 1)
                {
                    //Cut the first '$' char
                    if (ATCommand[0] == '$')
                        TByteArray.CutString(ref ATCommand, 1);
                }

                // All three strings start empty, so a short reply yields empty strings rather than
                // nulls.
                SU1_Command_APN APN = new SU1_Command_APN();
                APN.APN = "";
                APN.password = "";
                APN.UserName = "";

                string cmd_value = GetCommandValue(ATCommand);

                List<string> item_div = TByteArray.divideSring(cmd_value, ",");

                // Three or more fields, read in the order APN, user name, password; anything past
                // the third is ignored. A comma inside any value shifts every later field by one.
                if (item_div.Count >= 3)
                {
                    APN.APN = item_div[0];
                    APN.UserName = item_div[1];
                    APN.password = item_div[2];
                }

                return APN;
            }
        }

        public class TU1_ATResponseMsg_OBDGDTC : TU1_ATResponseMsg
        {
            /// <summary>
            /// Holds zero or more codes; zero when the reply has fewer than two lines.
            /// </summary>
            SU1_Command_OBDGDTC[] BaseData;

            public TU1_ATResponseMsg_OBDGDTC(TU1_MsgInfo msginfo, byte[] data)
            {
                MsgInfo = msginfo;
                Fmsg = data;
                CommandType = ECommandType.U1_OBDGDTC;
                string data_temp = "";
                switch (msginfo.ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        data_temp = Encoding.ASCII.GetString(data);
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        data_temp = Encoding.Unicode.GetString(data);
                        break;
                }
                BaseData = Parser(data_temp);
            }

            public override string DataToString()
            {
                string cmd_data = "";
                // Codes are joined with no separator, so two codes run together in the text.
                foreach(SU1_Command_OBDGDTC DTC in BaseData)
                {
                    cmd_data += DTC.DataToString();
                }
                


                return cmd_data;
            }

            public SU1_Command_OBDGDTC[] DataToStruct()
            {
                return BaseData;
            }

            public static SU1_Command_OBDGDTC[] Parser(string ATCommand)
            {
                // Starts empty so a reply without a second line returns an empty array rather than
                // null.
                SU1_Command_OBDGDTC[] Data = new SU1_Command_OBDGDTC[0];

                // The code list is read only from the second non-empty line, so the first line is
                // skipped. Lines are split on "\r\n", as the unit ends them, whatever the
                // platform's newline. Input with a lone "\n" stays one line and yields an empty array.
                string[] lines=ATCommand.Split(new string[1]{"\r\n"}, StringSplitOptions.RemoveEmptyEntries);
                // Only the second line is read; any third or later line is ignored. No leading '$'
                // is removed here, unlike most other Parsers.
                if (lines.Length >= 2)
                {
                    string cmd_value = GetCommandValue(lines[1]);
                    //$GDTC:2,072A,2727
                    string[] items=cmd_value.Split(new char[1]{','});
                    // The first field is the count the unit reports. If it exceeds the codes
                    // present it is cut down, e.g. "3,072A" gives 3, clamped to 1; if smaller,
                    // extra codes are dropped, so "1,072A,2727" reads only 072A. A negative count
                    // makes the allocation throw OverflowException.
                    int count = Int32.Parse(items[0]);
                    if (count > items.Length - 1)
                        count = items.Length - 1;
                    Data = new SU1_Command_OBDGDTC[count];

                    for (int i = 0; i < Data.Length; i++)
                    {
                        // Code i comes from field i + 1, since field 0 holds the count.
                        Data[i].DTC = items[i + 1];
                        // A code whose hex does not make exactly two bytes gets an empty
                        // TroubleCode, while DTC keeps the raw text.
                        Data[i].TroubleCode = GetTroubleCode(Data[i].DTC);
                    }
                }

                return Data;
            }

            /// <summary>
            /// Turns a two-byte hex code into a letter followed by four characters. Worked through
            /// the bit comments below: "072A" gives bytes 0x07 and 0x2A; the top two bits of 0x07
            /// are 00, giving "P"; bits 5 and 4 are 0, giving "0"; the low four bits give "7"; the
            /// second byte's nibbles give "2" and "A"; result "P072A".
            /// </summary>
            public static string GetTroubleCode(string DTC)
            {
                string TroubleCode = "";

                //072A=>Value=>0x72A
                byte[] byteDTC = TByteArray.ConverHexToBytes(DTC);

                if (byteDTC.Length == 2)//before transform, the length of DTM should be 2
                {
                    //PCBU
                    //bit 7 6
                    switch (TByteArray.GetBitFromValue(byteDTC[0], 6, 2))
                    {
                        // Two bits give 0..3, so one of the four cases matches; e.g. a first byte
                        // of 0xC1 has top bits 11 and starts the code with "U".
                        case 0:
                            TroubleCode = "P";
                            break;
                        case 1:
                            TroubleCode = "C";
                            break;
                        case 2:
                            TroubleCode = "B";
                            break;
                        case 3:
                            TroubleCode = "U";
                            break;
                    }

                    //bit 5 4
                    TroubleCode += TByteArray.GetBitFromValue(byteDTC[0], 4, 2).ToString();
                    //bit 3 2 1 0
                    TroubleCode += TByteArray.GetBitFromValue(byteDTC[0], 0, 4).ToString("X");


                    //bit 7 6 5 4
                    TroubleCode += TByteArray.GetBitFromValue(byteDTC[1], 4, 4).ToString("X");
                    //bit 3 2 1 0
                    TroubleCode += TByteArray.GetBitFromValue(byteDTC[1], 0, 4).ToString("X");

                }
                else
                    return "";

                // Reached only for two-byte input. The second character is the two-bit field
                // written in decimal, 0..3; the last three are nibbles written by ToString("X") as
                // one uppercase hex digit each, so 10 becomes "A".
                return TroubleCode;
            }
        }

    }
}
