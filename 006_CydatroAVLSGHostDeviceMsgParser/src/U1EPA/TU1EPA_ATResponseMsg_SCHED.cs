/*
 * Parses a schedule reply that holds one entry per line into an array of SU1EPA_Command_SCHED. The
 * constructor decodes the bytes as ASCII and parses them once. DataToString puts the command type
 * first and separates the entries with spaces.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
   public  class TU1EPA_ATResponseMsg_SCHED : TU1EPA_ATResponseMsg
    {
        SU1EPA_Command_SCHED[] BaseData;

        public TU1EPA_ATResponseMsg_SCHED(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_SCHED;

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

        public SU1EPA_Command_SCHED[] DataToStruct()
        {
            return BaseData;
        }

        public static SU1EPA_Command_SCHED[] Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand,  1);
            SU1EPA_Command_SCHED[] _arrSched;
            byte[] oldNew = { 0x0a };
            
            // The array length equals the number of LF-separated pieces. A piece that does not
            // hold four values keeps a default entry at its position.
            List<string> list = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(oldNew));
            _arrSched = new SU1EPA_Command_SCHED[list.Count];
            for (int i = 0; i < list.Count; i++)
            {
                // Adding back the LF that the split removed lets GetCommandValue cut at a CR LF
                // pair and leave the CR out of the last value.
                list[i] += TByteArray.ConvertToString(oldNew);
                List<string> oneData = TByteArray.divideSring(GetCommandValue(list[i]), ",");
                // The fields are index, start time, duration and a days byte, so "1,480,60,62"
                // gives start 480, duration 60 and days 62.
                if (oneData.Count == 4)
                {
                    _arrSched[i].nIndex = Int32.Parse(oneData[0]);
                    _arrSched[i].nStartTime = Int32.Parse(oneData[1]);
                    _arrSched[i].nDuration = Int32.Parse(oneData[2]);
                    _arrSched[i].byteDays = Byte.Parse(oneData[3]);
                }
            }

            return _arrSched;
        }
    }

}
