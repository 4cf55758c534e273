/*
 * Parses a device reply to the GPRSEN command. The constructor decodes the bytes by connection
 * type and hands the text to Parser, which splits the value part on commas into Option and
 * Priority. DataToString returns the raw bytes as text, not the parsed struct.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Response Message - GPRSEN ======
	public class TU1_ATResponseMsg_GPRSEN : TU1_ATResponseMsg
	{
		private SU1_Command_GPRSEN BaseData;

		public TU1_ATResponseMsg_GPRSEN(TU1_MsgInfo msginfo, byte[] data)
		{
			MsgInfo = msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1_GPRSEN;
            string lsMessage="";
            // sms and console bytes are decoded as UTF-16 (Encoding.Unicode). A connection type
            // outside these four leaves the text empty.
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
			string strOut = TByteArray.ConvertToString(Fmsg);
			return strOut;
		}

		public SU1_Command_GPRSEN DataToStruct()
		{
			return BaseData;
		}

		public static SU1_Command_GPRSEN Parser(string ATCommand)
		{
			
			// Text longer than one character that starts with '$' goes through CutString with 1
			// first; a lone "$" is passed on as it is.
			if (ATCommand.Length > 1)
				if (ATCommand[0].Equals('$'))
					TByteArray.CutString(ref ATCommand, 1);
			
			string lsXcmd = TU1_ATResponseMsg.GetCommandValue(ATCommand);

			SU1_Command_GPRSEN TempData = new SU1_Command_GPRSEN();

			string[] values = lsXcmd.Split(',');

			// Two values are needed. "1,2" gives Option 1 and Priority 2, a single value leaves
			// both at their defaults, and a third value is ignored.
			if (values.Length >= 2)
			{
				TempData.Option = int.Parse(values[0]);
				TempData.Priority = int.Parse(values[1]);
			}
            

			return TempData;
           
		}
	}
	#endregion
}
