/*
 * Builds a modem-ID command from a device request. After a UInt16 length is read for tcp or udp,
 * the text is split and its first value is parsed as an unsigned 64-bit ID.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Collections.Generic;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Request Command - Modem ID ======
	public class TU1_ATRequestCommand_ModemID : TU1_ATRequestCommand 
	{
		private SU1_Command_ModemID BaseData;

		public TU1_ATRequestCommand_ModemID(TU1_MsgInfo msginfo, byte[] data)
		{
			MsgInfo = msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1_ModemID;
            switch (msginfo.ConnectionType)
            {

                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    }
                    break;
            }
            List<string> CommandArray = TU1_ATRequestCommand.GetCommandValue(TByteArray.ConvertToString(data));

            // No count check comes before this index, so an empty list throws
            // ArgumentOutOfRangeException. A negative or non-numeric value makes UInt64.Parse
            // throw.
            BaseData.ModemID = UInt64.Parse(CommandArray[0]);
		}

		public override string DataToString()
		{
			string sout = "";
			sout += BaseData.DataToString();
			return sout;
		}
		
		public SU1_Command_ModemID DataToStruct()
		{               
			return BaseData;
		}
	}
	#endregion
}
