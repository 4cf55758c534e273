/*
 * Decodes a multi-line hosts reply into an array with one SP1_Command_Hosts per line. The
 * constructor decodes the bytes by connection type. Parser drops a leading '$', splits the text on
 * newline, and parses each line's index, FQDN flag, dotted IPv4 address and port. DataToString
 * joins the text of entries that received an address, separated by single spaces.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Net;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_Hosts : TP1_ATResponseMsg
    {
        SP1_Command_Hosts[] BaseData;

        public TP1_ATResponseMsg_Hosts(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Hosts;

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

            for (int i = 0; i < BaseData.Length; i++)
            {
                // Entries whose line did not yield four fields have a null IPAddress and are
                // skipped. A space is added only between printed entries, so if entries 0 and 2
                // are valid the result is 'A B'.
                if (BaseData[i].IPAddress != null)
                {
                    if (str != "")
                        str += " ";
                    str += BaseData[i].DataToString();
                }
            }

            return str;
        }

        public SP1_Command_Hosts[] DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_Hosts[] Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_Hosts[] ATStructs;
		    byte[] lineSplitter = {10};	// "\n"
		    List<String> DataSet = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(ATCommand, Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.ConvertToString(lineSplitter));

            // The array has one slot per split line, whether or not that line parses.
            ATStructs = new SP1_Command_Hosts[DataSet.Count];

            for (int count=0; count < DataSet.Count; count++)
            {
			    // The newline is appended back to each line before GetCommandValue reads it.
			    DataSet[count] += Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.ConvertToString(lineSplitter);

                List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(GetCommandValue(DataSet[count]), ",");
                // Exactly four fields are required; a line with three or five fields is skipped
                // and its slot left untouched.
                if (parameters.Count == 4)
                {
                    ATStructs[count].Index = int.Parse(parameters[0]);
                    ATStructs[count].FQDN = (SP1_Command_Hosts.EFQDN)int.Parse(parameters[1]);

                    byte[] ipBytes = new byte[4];
                    List<String> ipString = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(parameters[2], ".");
                    ipBytes[0] = byte.Parse(ipString[0]);
                    ipBytes[1] = byte.Parse(ipString[1]);
                    ipBytes[2] = byte.Parse(ipString[2]);
                    ipBytes[3] = byte.Parse(ipString[3]);
                    ATStructs[count].IPAddress = new IPAddress(ipBytes);

                    ATStructs[count].Port = ulong.Parse(parameters[3]);
                }
            }

            return ATStructs;
        }
    }
}
