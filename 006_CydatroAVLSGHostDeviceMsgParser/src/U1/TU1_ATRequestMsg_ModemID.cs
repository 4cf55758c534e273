/*
 * Builds a modem-ID command for a device. Query yields "AT$" and the name from DU1_CommandList
 * followed by "?". Setting appends "=" and the ID, and any other request type leaves the bare
 * name.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Request Message - Get & Set Modem ID ======
	public class TU1_ATRequestMsg_ModemID : TU1_ATRequestMsg
	{
		private SU1_Command_ModemID BaseData;
        public TU1_ATRequestMsg_ModemID(ERequestType type)
		{
            CommandType = ECommandType.U1_ModemID;
			FRequestType = type;
		}

        public TU1_ATRequestMsg_ModemID(SU1_Command_ModemID Value, ERequestType type)
		{
			BaseData = Value;
            CommandType = ECommandType.U1_ModemID;
			FRequestType = type;
		}
		public override string DataToString()
		{
			return BaseData.DataToString();
		}
		public override string ToATCommand()
		{
			string ATcommand = "AT$";
			ATcommand += TU1_MsgParse.DU1_CommandList[(UInt16)ECommandType.U1_ModemID];
			switch (FRequestType)
			{
				case ERequestType.Query:
					ATcommand += "?";
					break;
				case ERequestType.Setting:
					// The unsigned ID is written in decimal digits, so 12345 becomes "=12345".
					ATcommand = ATcommand + "=" + BaseData.ModemID.ToString();
					break;
			}
			return ATcommand;
        }
	}
	#endregion
}
