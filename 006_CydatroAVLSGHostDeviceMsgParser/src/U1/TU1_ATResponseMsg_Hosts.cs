/*
 * Parses a device HOSTS reply. The bytes are decoded by connection type, and Parser handles a
 * leading '$', splits the value part on commas and fills one host entry. The result is kept as an
 * array, and DataToString writes each entry after the command type name.
 */
using System;
using System.Net;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Text;
using System.Collections.Generic;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Response Message - Host ======
	public class TU1_ATResponseMsg_Hosts : TU1_ATResponseMsg
    {
        private SU1_Command_Hosts[] BaseData;

		public TU1_ATResponseMsg_Hosts(TU1_MsgInfo msginfo, byte[] data)
		{
			MsgInfo = msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1_Hosts;
            string lsMessage = "";
            switch (msginfo.ConnectionType)
            {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        {
                            // data in AscIISerivce used ASCII
                            lsMessage = Encoding.ASCII.GetString(data);
                        }
                        break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        {
                             lsMessage = Encoding.Unicode.GetString(data);
                        }
                        break;
            }
			BaseData = Parser(lsMessage);
		}

		public override string DataToString()
		{
			string strOut = "";
			foreach (SU1_Command_Hosts DataItem in BaseData)
			{
                // The prefix is repeated for every entry, so "U1_Hosts," comes before each one.
                strOut += CommandType.ToString() + ",";
				strOut += DataItem.DataToString();
			}
			return strOut;
		}

		public SU1_Command_Hosts[] DataToStruct()
		{
			return BaseData;
		}

		public static SU1_Command_Hosts[] Parser(string ATCommand)
		{
			SU1_Command_Hosts Item = new SU1_Command_Hosts();
			//first item
			//		Format:	AT$HOSTS? <CR><LF>
			//						$HOSTS = <index>,<FQDN>,0.0.0.0,<Port><CR><LF>
			//						$HOSTS = <index>,<FQDN>,0.0.0.0,<Port><CR><LF>
			//second item
			//		Format:	AT$HOSTS=<index>,<FQDN>,<IP Address>,<Port>
			if (ATCommand.Length > 1)
				if (ATCommand[0].Equals('$'))
					TByteArray.CutString(ref ATCommand, 1);
			
			
			string lsXcmd = TU1_ATResponseMsg.GetCommandValue(ATCommand);
			List<string> Values = TByteArray.divideSring(lsXcmd, ",");
			// Exactly four values are needed; three or five leave Item at its defaults. For
			// "1,0,<address>,8080" the result is Index 1, FQDN 0 and Port 8080.
			if (Values.Count == 4)
			{
				Item.Index = Int32.Parse(Values[0]);
				Item.FQDN = Int32.Parse(Values[1]);
				IPAddress IPAddr = new IPAddress(0);
				IPAddress.TryParse(Values[2], out IPAddr);
				Item.IPAddress = IPAddr;
				// UInt16.Parse throws OverflowException for ports above 65535 or below 0.
				Item.Port = UInt16.Parse(Values[3]);
			}

			// One entry is returned even when parsing fell back to defaults, so the array always
			// has length one.
			SU1_Command_Hosts[] outMsg = { Item };
			return outMsg;
		}
	}
	#endregion
}
