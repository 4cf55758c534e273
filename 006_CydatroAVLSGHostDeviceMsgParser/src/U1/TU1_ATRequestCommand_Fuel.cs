/*
 * Builds a fuel command from a device request. For tcp or udp a UInt16 length is read from the
 * data first, and then the text is split into values that are mapped by position onto BaseData.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Collections.Generic;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== Fuel Request Command ======
    public class TU1_ATRequestCommand_Fuel : TU1_ATRequestCommand
    {
        private SU1_Command_Fuel BaseData;

        public TU1_ATRequestCommand_Fuel(TU1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1_Fuel;
            switch (msginfo.ConnectionType)
            {

                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        // Fmsg is set before this ref call, so it keeps the array as it was
                        // received.
                        FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    }
                    break;
            }
            List<string> CommandArray = TU1_ATRequestCommand.GetCommandValue(TByteArray.ConvertToString(data));
            // Values are matched by index, so missing values keep their defaults and values after
            // the second are ignored.
            for (int i = 0; i < CommandArray.Count; i++)
            {
                switch (i)
                {
                    case 0:
                        // Only the exact text "0" disables; any other value enables.
                        if (CommandArray[0].CompareTo("0") == 0)
                            BaseData.Enable = false;
                        else
                            BaseData.Enable = true;
                        break;
                    case 1:
                        // Int32.Parse throws on text that is not numeric or is out of range.
                        BaseData.Time = Int32.Parse(CommandArray[1]);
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

        public SU1_Command_Fuel DataToStruct()
        {
            return BaseData;
        }
    }
    #endregion
}
