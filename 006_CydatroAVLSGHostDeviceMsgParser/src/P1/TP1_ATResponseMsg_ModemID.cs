/*
 * Decodes a modem-ID reply into a numeric ModemID and an optional UserName. Parsing runs once, in
 * the constructor, after the bytes are decoded by connection type.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_ModemID : TP1_ATResponseMsg
    {
        SP1_Command_ModemID BaseData;

        public TP1_ATResponseMsg_ModemID(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_ModemID;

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

        public SP1_Command_ModemID DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_ModemID Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if(ATCommand[0].Equals('$'))
                   Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_ModemID ATStruct = new SP1_Command_ModemID();

            string command = GetCommandValue(ATCommand);
            // UserName starts as an empty string, so it stays a string when the reply carries only
            // the ID.
            ATStruct.UserName = "";

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Fields beyond the second are ignored.
            if (parameters.Count >= 1)
            {
                // ulong.Parse accepts 0 to 18446744073709551615; a negative or non-numeric ID
                // throws from the constructor. Example: '12345' gives ModemID 12345 and an empty
                // UserName, and '12345,abc' also sets UserName to 'abc'.
                ATStruct.ModemID = ulong.Parse(parameters[0]);

                if (parameters.Count >= 2)
                    ATStruct.UserName = parameters[1];
            }
            return ATStruct;
        }
    }
}
