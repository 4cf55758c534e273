/*
 * Builds a PDSR command from a device request. For tcp or udp a UInt16 length is read from the
 * data first. The text is then split into values, and each of up to nine positions is parsed into
 * its own BaseData member, which DataToString and DataToStruct expose.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Collections.Generic;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== AT Request Command - PDSR ======
    public class TU1_ATRequestCommand_PDSR : TU1_ATRequestCommand
    {
        private SU1_Command_PDSR BaseData;

        public TU1_ATRequestCommand_PDSR(TU1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1_PDSR;
            switch (msginfo.ConnectionType)
            {

                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    }
                    break;
            }
            List<string> CommandArray = TU1_ATRequestCommand.GetCommandValue(TByteArray.ConvertToString(data));
            // Values are mapped by index. With "2,30,50" only Mode 2, MinimumTime 30 and Distance
            // 50 are set, and the other members keep their defaults; values after the ninth are
            // ignored.
            for (int i = 0; i < CommandArray.Count; i++)
            {
                switch (i)
                {
                    case 0:
                        // byte.Parse accepts 0 to 255, so a value such as 300 throws
                        // OverflowException; the same holds for every byte-parsed field below.
                        BaseData.Mode = byte.Parse(CommandArray[0]);
                        break;
                    case 1:
                        BaseData.MinimumTime = Int32.Parse(CommandArray[1]);
                        break;
                    case 2:
                        BaseData.Distance = byte.Parse(CommandArray[2]);
                        break;
                    case 3:
                        BaseData.HeadingChange = byte.Parse(CommandArray[3]);
                        break;
                    case 4:
                        BaseData.Destination = byte.Parse(CommandArray[4]);
                        break;
                    case 5:
                        BaseData.Reserve = byte.Parse(CommandArray[5]);
                        break;
                    case 6:
                        BaseData.Delay = byte.Parse(CommandArray[6]);
                        break;
                    case 7:
                        BaseData.TimeMultiplier = byte.Parse(CommandArray[7]);
                        break;
                    case 8:
                        // Only the exact text "1" sets IgnoreGPS; "0", "true" or any other text
                        // leaves it false.
                        BaseData.IgnoreGPS = (CommandArray[8] == "1") ? true : false;
                        break;
                    
                }
            }
        }

        public override string DataToString()
        {
            string sout = "";
            sout += BaseData.DataToString();
            return sout;
        }

        public SU1_Command_PDSR DataToStruct()
        {
            return BaseData;
        }
    }
    #endregion
}
