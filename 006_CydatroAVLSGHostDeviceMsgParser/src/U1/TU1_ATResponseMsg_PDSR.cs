/*
 * Parses a device PDSR reply. The bytes are decoded by connection type, and Parser reads nine
 * comma-separated settings from the value part into BaseData. DataToString puts the command type
 * name in front of the formatted settings.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Collections.Generic;
using System.Text;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Response Message - PDSR ======
	public class TU1_ATResponseMsg_PDSR : TU1_ATResponseMsg 
    {
        private SU1_Command_PDSR BaseData;

        public TU1_ATResponseMsg_PDSR(TU1_MsgInfo msginfo, byte[] data)
		{
			MsgInfo = msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1_PDSR;
            string lsMessage = "";
            // sms and console text is read as UTF-16; any other connection type leaves the text
            // empty.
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
            strOut += CommandType.ToString() + ",";
			strOut += BaseData.DataToString();
			return strOut;
		}

		public SU1_Command_PDSR DataToStruct()
		{
			return BaseData;
		}

		public static SU1_Command_PDSR Parser(string ATCommand)
		{
			SU1_Command_PDSR TempData = new SU1_Command_PDSR();
			
			if (ATCommand.Length > 1)
				if (ATCommand[0].Equals('$'))
					TByteArray.CutString(ref ATCommand, 1);
			
			string lsXcmd = TU1_ATResponseMsg.GetCommandValue(ATCommand);


			List<string> CommandArray = TByteArray.divideSring(lsXcmd, ",");
			// Fewer than nine values leave every field at its default, and values after the ninth
			// are ignored. For "1,60,100,30,0,0,5,1,1", Mode is 1, MinimumTime 60, Distance 100,
			// HeadingChange 30, Delay 5, TimeMultiplier 1 and IgnoreGPS true.
			if (CommandArray.Count >= 9)
			{
				// Mode, HeadingChange, Destination and Reserve use byte parsing, so values above
				// 255 throw OverflowException; the other numeric fields take the Int32 range.
				TempData.Mode		= Byte.Parse(CommandArray[0]); 
				TempData.MinimumTime= Int32.Parse(CommandArray[1]); 
				TempData.Distance	= Int32.Parse(CommandArray[2]); 
                TempData.HeadingChange = byte.Parse(CommandArray[3]); 
				TempData.Destination= Byte.Parse(CommandArray[4]); 
				TempData.Reserve	= Byte.Parse(CommandArray[5]); 
                TempData.Delay      = Int32.Parse(CommandArray[6]); 
                TempData.TimeMultiplier      = Int32.Parse(CommandArray[7]);
                // Only exactly "1" counts as true.
                TempData.IgnoreGPS = (CommandArray[8] == "1") ? true : false;
                
			}

           

			return TempData;
           
		}
	}
	#endregion
}
