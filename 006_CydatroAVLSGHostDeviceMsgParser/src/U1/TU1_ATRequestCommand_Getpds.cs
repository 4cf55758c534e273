/*
 * Wraps a get-PDS request received from a device. The constructor records the message info and the
 * raw bytes, and for tcp or udp links it reads a UInt16 length from the data. DataToString formats
 * BaseData and DataToStruct returns it.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== AT Request Command - GET PDS ======
    public class TU1_ATRequestCommand_Getpds : TU1_ATRequestCommand
    {
        private SU1_Command_Getpds BaseData;

        public TU1_ATRequestCommand_Getpds(TU1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1_Getpds;
            switch (msginfo.ConnectionType)
            {

                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        // Fmsg keeps the array as received, because it is assigned before this ref
                        // call.
                        FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    }
                    break;
            }
        }

        public override string DataToString()
        {
            string sout = "";
            sout += BaseData.DataToString();
            return sout;
        }

        public SU1_Command_Getpds DataToStruct()
        {
            return BaseData;
        }
    }
    #endregion
}
