/*
 * Holds an A1 acknowledgement whose status code is the 32-bit value Int32ConvertSequela reads from
 * the body, and answers it with a binary ack that carries the same transaction ID.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public class TA1_Acknowledgement : TBaseMsg
    {
        int FStatusCode;
        
        public TA1_Acknowledgement(TA1_MsgInfo msginfo, Byte[] data)
        { 
            this.MsgInfo = msginfo;
            FStatusCode = Utility.ByteStr.TByteArray.Int32ConvertSequela(ref data);
        }

        public TA1_BinaryAck Get_BinaryMsgAck()
        {
            // The casts assume MsgInfo is a TA1_MsgInfo whose Header is a TA1_Header_GPRS; any
            // other type throws.
            TA1_BinaryAck Ack = TA1_BinaryAck.MakeBinaryAck(((TA1_Header_GPRS)((TA1_MsgInfo)MsgInfo).Header).FTransactionID);
            return Ack;
        }

        public override String DataToString()
        {
            return FStatusCode.ToString();
        }

        public int StatusCode
        {
            get { return FStatusCode; }
        }
    }
}
