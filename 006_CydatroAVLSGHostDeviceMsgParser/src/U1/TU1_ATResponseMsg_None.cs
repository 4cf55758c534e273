/*
 * Holds a reply body that matches no known command and can wrap it in a binary response frame. One
 * constructor takes a body alone, and the other trims the received data to a stated length.
 * Get_ATResponseMsg puts the header fields in front of the body.
 */
using System;
using System.IO;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== AT Response Message - None ======
    public class TU1_ATResponseMsg_None : TU1_ATResponseMsg
    {
        private Byte[] BodyMsg;

        public TU1_ATResponseMsg_None(byte[] body)
        {
            BodyMsg = body;
        }
        public TU1_ATResponseMsg_None(TU1_MsgInfo msginfo, byte[] data, UInt16 DataLength)
        {
            MsgInfo = msginfo;
         
            FDataLength = DataLength;

            // If data is shorter than DataLength, the received bytes are kept as they are.
            if (data.Length >= DataLength)
            {
                // For 10 received bytes and DataLength 6, the first 6 bytes are copied; a
                // DataLength of 0 keeps all 10.
                if (DataLength > 0)
                    Fmsg = TByteArray.CopyBytes(data, 0, DataLength);
                else
                    Fmsg = data;
            }
            else
                Fmsg = data;
            CommandType = ECommandType.none;
            BodyMsg = Fmsg;
        }
        public override string DataToString()
        {
            string strOut = Encoding.ASCII.GetString(TByteArray.ASCIIFilter(BodyMsg, TByteArray.EFilterMode.FilterOut));
            return strOut;
        }
        public Byte[] Get_ATResponseMsg(UInt16 TransactionID)
        {
            MemoryStream TempStream = new MemoryStream();
            BinaryWriter TempBW = new BinaryWriter(TempStream);

            // The frame order is: the transaction ID from GetBytesSequela, a Response type byte,
            // 0x01, the body length from BitConverter in machine byte order, then the body. With a
            // two-byte ID, a 5-byte body gives 11 bytes.
            UInt16 MsgBodyLength = (UInt16)BodyMsg.Length;

            TempBW.Write(TByteArray.GetBytesSequela(TransactionID));
            TempBW.Write((byte)TMsgType.Response);
            TempBW.Write((byte)0x01);
            TempBW.Write(BitConverter.GetBytes(MsgBodyLength));
            TempBW.Write(BodyMsg);

            return TempStream.ToArray();

        }
	}

    #endregion
}
