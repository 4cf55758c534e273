/*
 * Decodes an IP-type reply. The constructor turns the bytes into text by connection type, and
 * Parser reads the whole command value as one integer cast to EIPType.
 */
using System;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_IPType : TP1_ATResponseMsg
    {
        /// <summary>
        /// Set once, in the constructor.
        /// </summary>
        SP1_Command_IPType BaseData;

        public TP1_ATResponseMsg_IPType(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_IPType;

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

        public SP1_Command_IPType DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_IPType Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_IPType ATStruct = new SP1_Command_IPType();
            string command = GetCommandValue(ATCommand);
            // The value is not split on commas, so it must be a single integer. '1,2' or empty
            // text makes int.Parse throw out of the constructor, while any integer, defined in the
            // enum or not, is accepted by the cast.
            ATStruct.IPType = (SP1_Command_IPType.EIPType)int.Parse(command);
            return ATStruct;
        }
    }
}
