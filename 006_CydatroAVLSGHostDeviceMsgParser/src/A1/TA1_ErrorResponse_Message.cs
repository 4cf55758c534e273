/*
 * Represents an A1 error response of the Message kind, keeping the raw body bytes as its status
 * and rendering them as text through ConvertToString.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public class TA1_ErrorResponse_Message:TErrorResponse
    {
        byte[] FStatus = null;
        public TA1_ErrorResponse_Message(TA1_MsgInfo msginfo, Byte[] data)
        {
            this.FErrorType = EErrorType.Message;
            this.MsgInfo = msginfo;
            // The array is stored by reference, so Status hands back the caller's own bytes.
            FStatus = data;
        }       
        public override String DataToString()
        {
            return TByteArray.ConvertToString(this.FStatus);
        }

        public byte[] Status
        {
            get { return FStatus; }
        }
    }
}
