/*
 * Parses an ignition-enable reply into an SU1EPA_Command_IGNEN with one flag and three byte
 * settings. The constructor chooses the decoding from the connection type: ASCII for TCP and UDP,
 * UTF-16 for SMS and console, and empty text otherwise. DataToString and DataToStruct expose the
 * single parsed value.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_IGNEN : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_IGNEN BaseData;

        public TU1EPA_ATResponseMsg_IGNEN(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_IGNEN;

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

        public SU1EPA_Command_IGNEN DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// At least four values are needed; otherwise the option stays false and the bytes stay 0,
        /// and values after the fourth are ignored. The first value is read with bool.Parse, so it
        /// must be "True" or "False" in any case. The others are read with Byte.Parse (0–255).
        /// Example: "true,2,1,0" sets option true, action 2, schedule 1 and forced connection 0.
        /// </summary>
        public static SU1EPA_Command_IGNEN Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SU1EPA_Command_IGNEN _sIGNEN;
            string cmdvalue = GetCommandValue(ATCommand);
            List<string> values = TByteArray.divideSring(cmdvalue, ",");
            _sIGNEN = new SU1EPA_Command_IGNEN();
            _sIGNEN.boolOption = false;
            _sIGNEN.byteAction = 0;
            _sIGNEN.byteSchedule = 0;
            _sIGNEN.byteForceConnection = 0;
            if (values.Count >= 4)
            {
                _sIGNEN.boolOption = bool.Parse(values[0]);
                _sIGNEN.byteAction = Byte.Parse(values[1]);
                _sIGNEN.byteSchedule = Byte.Parse(values[2]);
                _sIGNEN.byteForceConnection = Byte.Parse(values[3]);
            }
            return _sIGNEN;
        }
    }
}
