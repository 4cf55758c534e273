/*
 * Builds the binary acknowledgement frame sent back for A1 messages. MakeBinaryAck makes a GPRS
 * header with the given transaction ID and the acknowledgement message type, and the constructor
 * wraps the resulting bytes in a TA1_MsgInfo whose connection type is none.
 */
using System;
using System.Net.Sockets;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public class TA1_BinaryAck : TBaseMsg
    {        
         public  TA1_BinaryAck(Byte[] data) {
             this.MsgInfo = new TA1_MsgInfo(data, EMsgConnectionType.none);
         }

        protected virtual void AnlysisMsgBody(Byte[] data)
        {

        }

        public override String DataToString()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public static TA1_BinaryAck MakeBinaryAck(UInt16 TransID)
        {
            TA1_Header Header =
                TA1_Header_GPRS.MakeHeader((UInt16)TransID,
                                            EMsgType.A1_Acknowledgement);
            Byte[] senddata = Header.DataToBytes();

            // The frame is the header's first four bytes followed by two zero bytes, six bytes in
            // all, so DataToBytes must return at least four bytes.
            Byte[] data = { senddata[0], senddata[1], senddata[2], senddata[3], 0x00, 0x00 };
            return new TA1_BinaryAck(data);
        }

   }

}
