/*
 * Parses a device reply that carries the modem ID. tcp and udp bytes pass through ASCIIFilter
 * before ASCII decoding, and sms and console bytes are read as UTF-16. Parser turns the value part
 * into an unsigned 64-bit ID. DataToString shows the raw bytes, not the parsed value.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== AT Response Message - Modem ID ======
    public class TU1_ATResponseMsg_ModemID : TU1_ATResponseMsg
    {
        private SU1_Command_ModemID BaseData;

        public TU1_ATResponseMsg_ModemID(TU1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1_ModemID;
            string lsMessage = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                        // Unlike the other replies here, this path filters the bytes with
                        // EFilterMode.FilterOut before decoding. Connection types outside these
                        // four leave the text empty.
                        lsMessage = Encoding.ASCII.GetString(TByteArray.ASCIIFilter(data, TByteArray.EFilterMode.FilterOut));
                    
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                        lsMessage = Encoding.Unicode.GetString(data);
                    break;
            }
            
            BaseData = Parser(lsMessage);
        }
        public override string DataToString()
        {
            string strOut = TByteArray.ConvertToString(Fmsg);
            return strOut;
        }

        public SU1_Command_ModemID DataToStruct()
        {
            return BaseData;
        }

        public static SU1_Command_ModemID Parser(string ATCommand)
        {

        
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    TByteArray.CutString(ref ATCommand, 1);
           
            string lsXcmd = TU1_ATResponseMsg.GetCommandValue(ATCommand);

            SU1_Command_ModemID TempData = new SU1_Command_ModemID();
            // The whole value must be one number. Leading or trailing white space such as CR LF is
            // accepted, but commas, letters or an empty value make UInt64.Parse throw.
            TempData.ModemID =UInt64.Parse(lsXcmd);
           
            return TempData;

        }
    }
    #endregion
}
