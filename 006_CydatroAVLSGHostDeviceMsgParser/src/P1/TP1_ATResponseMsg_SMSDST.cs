/*
 * Decodes an SMSDST reply by keeping the whole command value as the Address string. Parsing runs
 * once, in the constructor, after the bytes are decoded by connection type.
 */
using System;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_SMSDST : TP1_ATResponseMsg
    {
        SP1_Command_SMSDST BaseData;

        public TP1_ATResponseMsg_SMSDST(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_SMSDST;

            string stringData = "";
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

        public SP1_Command_SMSDST DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_SMSDST Parser(String ATCommand)
        {
            // A leading '$' is passed to CutString only when more characters follow it, so a reply
            // of just '$' reaches GetCommandValue unchanged.
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_SMSDST ATStruct = new SP1_Command_SMSDST();
            string command = GetCommandValue(ATCommand);
            ATStruct.Address = "";
            // There is no splitting or validation: every character of the command value, commas
            // included, becomes part of Address.
            ATStruct.Address = command;
            return ATStruct;
        }
    }
}
