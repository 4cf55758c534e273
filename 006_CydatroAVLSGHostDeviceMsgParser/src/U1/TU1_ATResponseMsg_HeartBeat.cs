/*
 * Parses a device heartbeat reply. The bytes are decoded according to the connection type, then
 * Parser reads three comma-separated numbers into BaseData. DataToString puts the command type
 * name in front of the formatted values.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Collections.Generic;
using System.Text;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Response Message - HeartBeat ======
	public class TU1_ATResponseMsg_HeartBeat : TU1_ATResponseMsg 
    {
        private SU1_Command_HeartBeat BaseData;

        public TU1_ATResponseMsg_HeartBeat(TU1_MsgInfo msginfo, byte[] data)
		{
			MsgInfo = msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1_HeartBeat;
            string lsMessage = "";
            // A connection type outside these four leaves lsMessage empty before Parser runs.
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
            // The enum name is used, so the output starts with "U1_HeartBeat,".
            strOut += CommandType.ToString() + ",";
			strOut += BaseData.DataToString();
			return strOut;
		}

		public SU1_Command_HeartBeat DataToStruct()
		{
			return BaseData;
		}

		/// <summary>
		/// The fields are read from the value after "=", as the other replies do.
		/// </summary>
		public static SU1_Command_HeartBeat Parser(string ATCommand)
		{
			SU1_Command_HeartBeat TempData = new SU1_Command_HeartBeat();
			
			if (ATCommand.Length > 1)
				if (ATCommand[0].Equals('$'))
					TByteArray.CutString(ref ATCommand, 1);

         
			List<string> CommandArray = TByteArray.divideSring(TU1_ATResponseMsg.GetCommandValue(ATCommand),",");
			// All three values are required. "60,1,30" gives Period 60, SendGPS 1 and
			// AcquisitionTimeout 30. Two or fewer values leave every field at its default, and a
			// fourth is ignored. Text that is not numeric makes Int32.Parse throw.
			if (CommandArray.Count >= 3)
			{
				TempData.Period = Int32.Parse(CommandArray[0]); 
				TempData.SendGPS = Int32.Parse(CommandArray[1]); 
				TempData.AcquisitionTimeout = Int32.Parse(CommandArray[2]); 
			}
			
           
			return TempData;

		}
	}
	#endregion
}
