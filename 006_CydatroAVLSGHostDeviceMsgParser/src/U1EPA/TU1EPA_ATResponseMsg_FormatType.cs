/*
 * Turns a format-type reply into an SU1EPA_Command_FormatType that holds one enum value. The
 * constructor always decodes the bytes as ASCII and parses them once. DataToString and
 * DataToStruct then expose the stored result.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_FormatType : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_FormatType BaseData;

        public TU1EPA_ATResponseMsg_FormatType(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_FormatType;

            string strConv = "";
                    strConv = System.Text.Encoding.ASCII.GetString(data);

            BaseData = Parser(strConv);
        }

        public override string DataToString()
        {
            string strResult = "";
            strResult += BaseData.DataToString();

            return strResult;
        }

        public SU1EPA_Command_FormatType DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// A leading '$' is cut off if present. The value after '=' is parsed as an integer and
        /// cast to EFormatType. The cast does not check that the number is a defined member, and an
        /// empty or non-numeric value makes Int32.Parse throw.
        /// </summary>
        public static SU1EPA_Command_FormatType Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand,  1);
            string strValue = GetCommandValue(ATCommand);
            SU1EPA_Command_FormatType _sFormatType = new SU1EPA_Command_FormatType();
            _sFormatType.FormatType = (SU1EPA_Command_FormatType.EFormatType)Int32.Parse(strValue);
            return _sFormatType;
        }
    }
}
