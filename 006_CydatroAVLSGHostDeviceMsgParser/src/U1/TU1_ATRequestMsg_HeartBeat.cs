/*
 * Builds a heartbeat command for a device that either asks for the current setting or sets a new
 * one. The request type passed to the constructor chooses the form.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== HeartBeat Request Command ======
	public class TU1_ATRequestMsg_HeartBeat : TU1_ATRequestMsg
	{
		private SU1_Command_HeartBeat BaseData;
		
        public TU1_ATRequestMsg_HeartBeat(ERequestType type)
		{
			FRequestType = type;
           CommandType = ECommandType.U1_HeartBeat; 
		}

        public TU1_ATRequestMsg_HeartBeat(SU1_Command_HeartBeat Value, ERequestType type)
		{
			BaseData = Value;
			FRequestType = type;
            CommandType = ECommandType.U1_HeartBeat;
		}
		public override string DataToString()
		{
			return BaseData.DataToString();
		}

        public override string ToATCommand()
		{
			string ATcommand = "AT$";
			ATcommand += TU1_MsgParse.DU1_CommandList[(UInt16)ECommandType.U1_HeartBeat];
			// Query gives "AT$<name>?" and Setting gives "AT$<name>=" followed by the formatted
			// BaseData. Any other type returns the bare name.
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
