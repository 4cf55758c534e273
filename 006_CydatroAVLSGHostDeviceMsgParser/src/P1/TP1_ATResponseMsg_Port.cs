/*
 * Decodes a port reply by reading the whole command value as an unsigned 64-bit number, parsing
 * once inside the constructor.
 */
using System;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_Port : TP1_ATResponseMsg
    {
        SP1_Command_Port BaseData;

        public TP1_ATResponseMsg_Port(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Port;

            string stringData = "";
            // tcp and udp bytes are read as ASCII, and sms and console bytes as UTF-16.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    stringData = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    stringData = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            BaseData = Parser(stringData);
        }

        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        public SP1_Command_Port DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_Port Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_Port ATStruct = new SP1_Command_Port();
            string command = GetCommandValue(ATCommand);
            // The value is not split on commas. '5000' gives Port 5000, while empty text, a minus
            // sign or '50,60' makes ulong.Parse throw, and that exception propagates out of the
            // constructor.
            ATStruct.Port = ulong.Parse(command);
            return ATStruct;
        }
    }
}
