/*
 * Builds a heartbeat command from a device request. For tcp or udp a UInt16 length is read from
 * the data, then the text is split into values and the first value becomes the period in BaseData.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Collections.Generic;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== HeartBeat (HB) Request Command ======
    public class TU1_ATRequestCommand_HB : TU1_ATRequestCommand
    {
        private SU1_Command_HeartBeat BaseData;

        public TU1_ATRequestCommand_HB(TU1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1_HeartBeat;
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
            // Only index 0 is used, so an empty list leaves Period at its default and any further
            // values are ignored.
            for (int i = 0; i < CommandArray.Count; i++)
            {
                switch (i)
                {
                    case 0:
                        // For example, a first value of "60" gives Period 60; text that is not
                        // numeric makes Int32.Parse throw.
                        BaseData.Period = Int32.Parse(CommandArray[0]);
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

        public SU1_Command_HeartBeat DataToStruct()
        {
            return BaseData;
        }
    }
    #endregion
}
