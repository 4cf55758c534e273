/*
 * Classifies the text of a device reply and builds the matching typed message object.
 * MakeResponseMsg decodes the bytes, classifies the text with GetCommandtype(string) and passes
 * the original bytes to one subclass constructor. Each subclass decodes those bytes again and
 * reads its fields through GetCommandValue. Fmsg keeps the raw bytes, FCommandType the
 * classification, and FDataLength a length that some constructors receive.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public abstract class TU1EPA_ATResponseMsg : TBaseMsg
    {
        protected ECommandType FCommandType = ECommandType.none;
        /// <summary>
        /// Set only by constructors that take a length, and MakeResponseMsg passes 0 to them.
        /// </summary>
        protected ushort FDataLength = 0;
        public byte[] Fmsg;

        public ushort DataLength
        {
            get { return (FDataLength); }
            set { FDataLength = value; }
        }

        protected TU1EPA_ATResponseMsg()
        {
        }

        protected virtual void AnlysisMsgBody(byte[] data)
        {
        }

        public byte[] msg
        {
            get { return Fmsg; }
        }
        /// <summary>
        /// Splits the text on Environment.NewLine and drops empty lines. A single line of at least
        /// five characters that starts with OK or ERROR is a command result. With exactly two lines
        /// the key comes from the second line, so "AT$APN?" followed by "$APN=net" gives APN. Any
        /// other line count gives none.
        /// </summary>
        public static ECommandType GetCommandtype(byte[] bodyData)
        {
            string strMsg = TByteArray.ConvertToString(bodyData);
            string[] AllLines = strMsg.Split(new String[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
            if(AllLines.Length == 1)
            {
                if(AllLines[0].Length >=5)
                {
                      if (strMsg.Substring(0, 2).CompareTo("OK") == 0 || strMsg.Substring(0, 5).CompareTo("ERROR") == 0)
                          {
                        return ECommandType.CommandResult;
                    }
                }
            }

            if (AllLines.Length == 2)
            {
                string strCommandkey = TU1EPA_ATResponseMsg.GetCommandkey(AllLines[1]);
                return TU1EPA_MsgParse.GetCommandType(strCommandkey.ToUpper());
            }

            return ECommandType.none;
        }
        /// <summary>
        /// Text that starts with OK or ERROR is a command result. Anything else is classified by
        /// its upper-cased key, so "$apn=x" and "$APN=x" map to the same type.
        /// </summary>
        public static ECommandType GetCommandtype(string bodyData)
        {
            if (bodyData.Length >= 2)
            {
                if (bodyData.StartsWith("OK", StringComparison.Ordinal) || bodyData.StartsWith("ERROR", StringComparison.Ordinal))
                {
                    return ECommandType.CommandResult;
                }
            }
            string strCommandkey = TU1EPA_ATResponseMsg.GetCommandkey(bodyData);
            return TU1EPA_MsgParse.GetCommandType(strCommandkey.ToUpper());
        }

        public static TBaseMsg MakeResponseMsg(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            ushort DataLength = 0;
            ECommandType cmdType = ECommandType.none;
            // The bytes are decoded with the system default encoding and passed through
            // ASCIIFilter in the default mode of its enum. Only this classification uses the
            // filtered text; each subclass receives the unmodified bytes.
            string strCmd = System.Text.Encoding.Default.GetString(data);

           strCmd= TByteArray.ASCIIFilter(strCmd, default(TByteArray.EFilterMode));

            cmdType = GetCommandtype(strCmd);

            switch (cmdType)
            {
                case ECommandType.U1EPA_ModemID:
                    return new TU1EPA_ATResponseMsg_ModemID(msginfo, data);
                case ECommandType.U1EPA_Hosts:
                     return new TU1EPA_ATResponseMsg_Hosts(msginfo, data);
                case ECommandType.U1EPA_IPType:
                     return new TU1EPA_ATResponseMsg_IPType(msginfo, data);
                case ECommandType.U1EPA_NetConfig:
                    return new TU1EPA_ATResponseMsg_NetConfig(msginfo, data);
                case ECommandType.U1EPA_SMSDST:
                    return new TU1EPA_ATResponseMsg_SMSDST(msginfo, data);
               case ECommandType.U1EPA_PDSR:
                   return new TU1EPA_ATResponseMsg_PDSR(msginfo, data);
               case ECommandType.U1EPA_HeartBeat:
                   return new TU1EPA_ATResponseMsg_HeartBeat(msginfo, data);
               case ECommandType.U1EPA_GPRSEN:
                   return new TU1EPA_ATResponseMsg_GPRSEN(msginfo, data);
                case ECommandType.U1EPA_APN:
                    return new TU1EPA_ATResponseMsg_APN(msginfo, data);
                case ECommandType.U1EPA_PWRM:
                    return new TU1EPA_ATResponseMsg_PWRM(msginfo, data);
                case ECommandType.U1EPA_OBDMODE:
                    return new TU1EPA_ATResponseMsg_OBDMODE(msginfo, data);
                case ECommandType.U1EPA_OBDRPT:
                    return new TU1EPA_ATResponseMsg_OBDRPT(msginfo, data);
                // DataLength is never changed above, so geofence messages always receive 0 here.
                case ECommandType.U1EPA_GF:
                    return new TU1EPA_ATResponseMsg_GF(msginfo, data, DataLength);
                case ECommandType.U1EPA_GFEN:
                    return new TU1EPA_ATResponseMsg_GFEN(msginfo, data, DataLength);
                case ECommandType.U1EPA_FormatType:
                    return new TU1EPA_ATResponseMsg_FormatType(msginfo, data);
                case ECommandType.U1EPA_SCHED:
                    return new TU1EPA_ATResponseMsg_SCHED(msginfo, data);
                case ECommandType.U1EPA_OBDGDTC:
                    return new TU1EPA_ATResponseMsg_OBDGDTC(msginfo, data);
                case ECommandType.CommandResult:
                    return new TU1EPA_ATResponseMsg_CommandResult(msginfo, data);
                // IGN and IGNEN replies, like any type not listed above, become a
                // TU1EPA_ATResponseMsg_None object.
                case ECommandType.U1EPA_IGN:
                case ECommandType.U1EPA_IGNEN:
                default:
                    return new TU1EPA_ATResponseMsg_None(msginfo, data, DataLength);
            }
        }
        public ECommandType CommandType
        {
            get { return FCommandType; }
            set { FCommandType = value; }
        }

        /// <summary>
        /// The text must start with '$', and the key is everything between the '$' and the first
        /// '='. In "$APN=x" the '=' is at 4, so Substring(1, 3) gives "APN". "$=x" puts '=' at 1
        /// and gives an empty result, as does text that does not start with '$'.
        /// </summary>
        public static string GetCommandkey(string data)
        {
            if (data == "") return "";
            string value =  GetCommandValue(data);
            string result = "";
            //Look for key value pairs
            if (data[0] == '$')
            {
                int index = data.IndexOf("=");
                if (index > 1)
                {
                    result = data.Substring(1, index-1);
                    return result;
                }
            }
            return "";

        }

        /// <summary>
        /// Cuts out the value between the first '=' and the end of the line. If either CR or LF is
        /// missing, the rest of the string is returned, so "$A=1\n" gives "1\n". If the first CR
        /// comes after '=' and LF follows it directly, the value stops at the CR: "$APN=abc\r\n"
        /// has '=' at 4 and CR at 8, which gives "abc". Any other layout, such as a CR before the
        /// '=', returns an empty string.
        /// </summary>
        public static string GetCommandValue(string data)
        {
            string result = "";
            int index = data.IndexOf("=");
            if (index >= 0 )
            {
                byte[] carriageReturnhex = { 0x0d };
                byte[] newLinehex = { 0x0a };
                int carriageReturn = data.IndexOf(TByteArray.ConvertToString(carriageReturnhex));
                int newLinehex1 = data.IndexOf(TByteArray.ConvertToString(newLinehex));
                if (carriageReturn == -1 || newLinehex1== -1)
                {
                    result = data.Substring(index + 1);
                    return result;
                }

                if(carriageReturn   >  index && carriageReturn + 1 == newLinehex1)
                {
                    result = data.Substring(index + 1, carriageReturn-(index + 1));
                    return result;
                }
            }
            return "";

        }
    }
}
