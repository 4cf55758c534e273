/*
 * Parses an OBD report setting reply into a one-element array of SU1EPA_Command_OBDRPT. The
 * constructor decodes the bytes as ASCII and parses them once. DataToString joins the elements'
 * text.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_OBDRPT : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_OBDRPT[] BaseData;

        public TU1EPA_ATResponseMsg_OBDRPT(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_OBDRPT;

            string strConv = "";
                    strConv = System.Text.Encoding.ASCII.GetString(data);
            BaseData = Parser(strConv);
        }

        public override string DataToString()
        {
            string strResult = "";
            // Each element is followed by a comma, so the text always ends with one.
            foreach (SU1EPA_Command_OBDRPT _s in BaseData)
            {
                strResult += _s.DataToString() + ",";
            }
            return strResult;
        }

        public SU1EPA_Command_OBDRPT[] DataToStruct()
        {
            return BaseData;
        }

        public static SU1EPA_Command_OBDRPT[] Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SU1EPA_Command_OBDRPT _sOBDRPT;
            string membervalue = GetCommandValue(ATCommand);

            List<string> values = TByteArray.divideSring(membervalue, ",");
            _sOBDRPT = new SU1EPA_Command_OBDRPT();
            _sOBDRPT.byteGroup = 0;
            _sOBDRPT.boolEnable = false;
            _sOBDRPT.uInterval = 0;
            _sOBDRPT.byteDataCollect = 0;
            // At least four values are needed; otherwise every field stays zero or false. Enable
            // is true only for the exact text "1". So "1,1,60,3" sets group 1, enabled, interval
            // 60 and data collect 3, while "true" counts as disabled. The interval must fit in a
            // UInt16 (0–65535).
            if (values.Count >= 4)
            {
                _sOBDRPT.byteGroup = Byte.Parse(values[0]);
                _sOBDRPT.boolEnable = values[1] == "1" ? true : false;
                _sOBDRPT.uInterval = UInt16.Parse(values[2]);
                _sOBDRPT.byteDataCollect = Byte.Parse(values[3]);
            }

            return new SU1EPA_Command_OBDRPT[1] { _sOBDRPT };
        }
    }
}
