/*
 * Parses a power-management reply into an SU1EPA_Command_PWRM with eight numeric settings. The
 * constructor decodes the bytes as ASCII and parses them once. DataToString and DataToStruct
 * expose the stored struct.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_PWRM : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_PWRM BaseData;

        public TU1EPA_ATResponseMsg_PWRM(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_PWRM;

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

        public SU1EPA_Command_PWRM DataToStruct()
        {
            return BaseData;
        }

        public static SU1EPA_Command_PWRM Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SU1EPA_Command_PWRM _sPWRM;
            string cmdvalue = GetCommandValue(ATCommand);
            List<string> values = TByteArray.divideSring(cmdvalue, ",");
            _sPWRM = new SU1EPA_Command_PWRM();
            _sPWRM.byteIID = 0;
            _sPWRM.byteNoMotionD = 0;
            _sPWRM.byteNoCommD = 0;
            _sPWRM.byteLowWakeD = 0;
            _sPWRM.byteLowOnD = 0;
            _sPWRM.uLowTransD = 0;
            _sPWRM.byteVLowWakeD = 0;
            _sPWRM.byteVLowOnD = 0;
            // All eight values must be present; otherwise every field stays 0, and values after
            // the eighth are ignored. The sixth value is a UInt16 (0–65535) and the rest are bytes
            // (0–255), so "1,2,3,4,5,300,6,7" parses, but 300 in any byte position throws. A throw
            // returns no partial struct, because the struct is returned only after every parse
            // succeeds.
            if (values.Count >= 8)
            {
                _sPWRM.byteIID = Byte.Parse(values[0]);
                _sPWRM.byteNoMotionD = Byte.Parse(values[1]);
                _sPWRM.byteNoCommD = Byte.Parse(values[2]);
                _sPWRM.byteLowWakeD = Byte.Parse(values[3]);
                _sPWRM.byteLowOnD = Byte.Parse(values[4]);
                _sPWRM.uLowTransD = UInt16.Parse(values[5]);
                _sPWRM.byteVLowWakeD = Byte.Parse(values[6]);
                _sPWRM.byteVLowOnD = Byte.Parse(values[7]);
            }
            return _sPWRM;
        }
    }
}
