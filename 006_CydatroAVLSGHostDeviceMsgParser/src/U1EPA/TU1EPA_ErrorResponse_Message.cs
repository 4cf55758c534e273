/*
 * Wraps an error reply. The raw bytes are kept as the status under EErrorType.Message, and
 * DataToString decodes them back to text.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
	public class TU1EPA_ErrorResponse_Message : TErrorResponse
	{
		private byte[] FStatus;
		public TU1EPA_ErrorResponse_Message(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			FErrorType=EErrorType.Message;
			MsgInfo=msginfo;
			FStatus=data;
		}
		public override string DataToString()
		{
			return TByteArray.ConvertToString(FStatus);
		}

		public byte[] Status
		{
			get{return FStatus;}
		}
	}
}
