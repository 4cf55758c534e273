/*
 * Parses an OBD mode reply into an SU1EPA_Command_OBDMODE that holds one byte. The constructor
 * decodes ASCII, removes NUL characters and parses the text once.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_OBDMODE : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_OBDMODE BaseData;

        public TU1EPA_ATResponseMsg_OBDMODE(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_OBDMODE;

            string strConv = "";
                    // NUL characters are removed so that they do not reach GetCommandValue and
                    // Byte.Parse.
                    strConv = System.Text.Encoding.ASCII.GetString(data).Replace("\0", "");
            BaseData = Parser(strConv);
        }

        public override string DataToString()
        {
            string strResult = "";
            strResult += BaseData.DataToString();

            return strResult;
        }

        public SU1EPA_Command_OBDMODE DataToStruct()
        {
            return BaseData;
        }

        public static SU1EPA_Command_OBDMODE Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand,  1);
            string strValue = GetCommandValue(ATCommand);
            SU1EPA_Command_OBDMODE _sOBDMODE = new SU1EPA_Command_OBDMODE();

            // There is no fallback here. An empty value, or a number outside 0–255, makes
            // Byte.Parse throw.
            _sOBDMODE.byteMode = Byte.Parse(strValue);
            return _sOBDMODE;
        }
    }
}
