/*
 * Carries a command string supplied by the caller and sends it as given: ToATCommand returns it
 * unchanged with no "AT$" prefix added, and DataToString shows the same text.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Request Message - Free Command ======
	public class TU1_ATRequestMsg_FreeCommand : TU1_ATRequestMsg
	{
		private string FCommand;

		public TU1_ATRequestMsg_FreeCommand(string Command)
		{
			FCommand = Command;
			CommandType  = ECommandType.FreeCommand;
		}
		public override string DataToString()
		{
			string sout = "";
			sout += FCommand.ToString();
			return sout;
		}
		public override string ToATCommand()
		{
			return FCommand;
		}
	}
	#endregion
}
