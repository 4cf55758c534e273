/*
 * Parses an ignition-setting reply into an SU1EPA_Command_IGN with a debounce time and a status
 * flag. The constructor chooses the decoding from the connection type: ASCII for TCP and UDP,
 * UTF-16 for SMS and console, and empty text otherwise. It then parses the text once.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_IGN : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_IGN BaseData;

        public TU1EPA_ATResponseMsg_IGN(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_IGN;

            string strConv = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    strConv = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    strConv = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            BaseData = Parser(strConv);
        }

        public override string DataToString()
        {
            string strResult = "";
            strResult += BaseData.DataToString();

            return strResult;
        }

        public SU1EPA_Command_IGN DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// Fields default to 0 and false and are replaced only when at least two values follow the
        /// '='; further values are ignored. Byte.Parse accepts 0–255. bool.Parse accepts "True" or
        /// "False" in any case but not "1" or "0", so "5,true" sets debounce to 5 and status to
        /// true, while "5,1" throws.
        /// </summary>
        public static SU1EPA_Command_IGN Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SU1EPA_Command_IGN _sIGN;
            string cmdvalue = GetCommandValue(ATCommand);
            List<string> values = TByteArray.divideSring(cmdvalue, ",");
            _sIGN = new SU1EPA_Command_IGN();
            _sIGN.byteDebounceTime = 0;
            _sIGN.boolStatus = false;
            if (values.Count >= 2)
            {
                _sIGN.byteDebounceTime = Byte.Parse(values[0]);
                _sIGN.boolStatus = bool.Parse(values[1]);
            }

            return _sIGN;
        }
    }
}
