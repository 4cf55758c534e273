/*
 * Parses a geofence-enable reply into a one-element SU1EPA_Command_GFEN array. The constructor
 * decodes the bytes as ASCII and keeps the length passed in. DataToString puts the command type, a
 * comma and a space before the element's text.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATResponseMsg_GFEN : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_GFEN[] BaseData;

        public TU1EPA_ATResponseMsg_GFEN(TU1EPA_MsgInfo msginfo, byte[] data, ushort DataLength)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            FDataLength = DataLength;
            CommandType = ECommandType.U1EPA_GFEN;
            string strConv = "";
                    strConv = System.Text.Encoding.ASCII.GetString(data);

            BaseData = Parser(strConv);
        }

        public override string DataToString()
        {
            string strResult = "";
            strResult += CommandType.ToString() + ",";

            for (int i = 0; i < BaseData.Length; i++)
            {
                if (strResult != "") strResult += " ";
                strResult += BaseData[i].DataToString();
            }
            return strResult;
        }

        public SU1EPA_Command_GFEN[] DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// Fields are read only when exactly five comma-separated values are present, in the order
        /// index, option, action, schedule, forced connection; "2,1,0,3,1" sets Index to 2 and
        /// Forceconnection to 1. Any other count returns a default struct, and a field that is not
        /// an integer makes Int32.Parse throw.
        /// </summary>
        public static SU1EPA_Command_GFEN[] Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand,  1);
            string strValue = GetCommandValue(ATCommand);
            string[] strValues = strValue.Split(',');
            SU1EPA_Command_GFEN _sGFEN = new SU1EPA_Command_GFEN();
            if (strValues.Length == 5)
            {
                _sGFEN.Index = Int32.Parse(strValues[0]);
                _sGFEN.Option = Int32.Parse(strValues[1]);
                _sGFEN.Action = Int32.Parse(strValues[2]);
                _sGFEN.Schedule = Int32.Parse(strValues[3]);
                _sGFEN.Forceconnection = Int32.Parse(strValues[4]);
            }
            return new SU1EPA_Command_GFEN[1] { _sGFEN };
        }
    }
}
