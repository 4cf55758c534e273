/*
 * Builds a host-list command for a device. It is either a query ending in "?" or a setting that
 * appends "=" and the formatted host entry after "AT$" and the name from DU1_CommandList.
 */
using System;
using System.Net;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Request Message - Get & Set HOST ======
	public class TU1_ATRequestMsg_Hosts : TU1_ATRequestMsg
	{
		private SU1_Command_Hosts BaseData;
        
        /// <summary>
        /// Fills Index and FQDN with 0 and the address with IPAddress(0); Port is not assigned
        /// here.
        /// </summary>
        public TU1_ATRequestMsg_Hosts(ERequestType type)
		{
			BaseData.Index = 0;
			BaseData.FQDN = 0;
			BaseData.IPAddress = new IPAddress(0);
            CommandType = ECommandType.U1_Hosts;
			FRequestType = type;
		}

        public TU1_ATRequestMsg_Hosts(SU1_Command_Hosts Value, ERequestType type)
		{
			BaseData = Value;
            CommandType = ECommandType.U1_Hosts;
			FRequestType = type;
		}
		public override string DataToString()
		{
			return BaseData.DataToString();
		}
		public override string ToATCommand()
		{
			string ATcommand = "AT$";
			ATcommand += TU1_MsgParse.DU1_CommandList[(UInt16)ECommandType.U1_Hosts];
			switch (FRequestType)
			{
				case ERequestType.Query:
					ATcommand += "?";
					break;
				case ERequestType.Setting:
					ATcommand = ATcommand + "=" + BaseData.DataToString();
					break;
			}
			return ATcommand;
		}
	}
	#endregion
}
