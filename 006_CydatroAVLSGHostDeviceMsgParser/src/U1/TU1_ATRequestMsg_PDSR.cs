/*
 * Builds a PDSR command for a device. After "AT$" and the name from DU1_CommandList, the request
 * type chosen at construction decides what ToATCommand appends: "?" for a query, or "=" with the
 * formatted BaseData for a setting.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== PDSR Request Command ======
	public class TU1_ATRequestMsg_PDSR : TU1_ATRequestMsg
	{
		private SU1_Command_PDSR BaseData;
		
		/// <summary>
		/// Leaves BaseData at its defaults, so a Setting built this way sends those default values.
		/// </summary>
		public TU1_ATRequestMsg_PDSR(ERequestType type)
		{	
			CommandType = ECommandType.U1_PDSR;
			FRequestType = type;
		}

		public TU1_ATRequestMsg_PDSR(SU1_Command_PDSR Value, ERequestType type)
		{
			BaseData = Value;
			CommandType = ECommandType.U1_PDSR;
			FRequestType = type;
		}
		public override string DataToString()
		{
			return BaseData.DataToString();
		}

		public override string ToATCommand()
		{
			string ATcommand = "AT$";
			ATcommand += TU1_MsgParse.DU1_CommandList[(UInt16)ECommandType.U1_PDSR];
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
