/*
 * Turns a device's APN reply into an SP1_Command_APN. The constructor decodes the raw bytes to
 * text according to the connection type. Parser then drops a leading '$', takes the command value
 * and splits it on commas. DataToString and DataToStruct expose the result. Parsing runs once,
 * inside the constructor.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_APN : TP1_ATResponseMsg
    {
        SP1_Command_APN BaseData;

        public TP1_ATResponseMsg_APN(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_APN;

            string stringData = "";
            // tcp and udp payloads are read as ASCII, and sms and console payloads as UTF-16. Any
            // other connection type leaves the text empty.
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

        public SP1_Command_APN DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_APN Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_APN ATStruct = new SP1_Command_APN();

            string command = GetCommandValue(ATCommand);
            ATStruct.APN = "";
            ATStruct.password = "";
            ATStruct.UserName = "";

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // The three strings are filled only when at least three fields arrive; otherwise all
            // three stay empty. Extra fields are ignored.
            if (parameters.Count >= 3)
            {
                ATStruct.APN = parameters[0];
                ATStruct.UserName = parameters[1];
                ATStruct.password = parameters[2];
            }

            return ATStruct;
        }
    }
}
