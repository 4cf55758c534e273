/*
 * Parses an A1 Garmin message from TCP or UDP bodies. The body holds a 16-bit declared length, the
 * Garmin payload, two bytes passed to CutBytes with the result discarded, and then two six-byte
 * timestamps. For other connection types nothing is parsed and every field keeps its default.
 * DataToString joins the payload as hex with both times, and Get_BinaryMsgAck builds the reply
 * from the GPRS header's transaction ID.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public class TA1_Garmin : TBaseMsg
    {
        protected UInt16 FDataLength;
        byte[] FGarminData;
        DateTime FRTCTime;
        DateTime FSendingTime;

        public byte[] GarminData
        {
            get { return FGarminData; }
        }

        public DateTime RTCTime
        {
            get { return FRTCTime; }
        }

        public DateTime SendingTime
        {
            get { return FSendingTime; }
        }

        public UInt16 DataLength
        {
            get { return FDataLength; }
            set { FDataLength = value; }
        }

        public TA1_Garmin(TA1_MsgInfo msginfo, Byte[] data)
        {
            this.MsgInfo = msginfo;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    // The payload length is the declared length minus 14; a declared length of 30
                    // gives a 16-byte payload.
                    FGarminData = TByteArray.CutBytes(ref data, 0, FDataLength - 14);
                    TByteArray.CutBytes(ref data, 0, 2);

                    //2 byte yyyy, 1 byte Month, 1 byte day, 1 byte Hour, 1 byte minute, 1 byte second
                    if (data.Length >= 6 * 2)
                    {
                        try
                        {
                            // Each timestamp is six bytes in the order hour, minute, second, year
                            // since 2000, month, day. For example, 0A 1E 00 18 03 05 gives
                            // 2024-03-05 10:30:00.
                            FRTCTime =
                                new DateTime(data[3] + 2000, data[4], data[5], data[0], data[1], data[2]);
                        }
                        catch
                        {
                            // Out-of-range fields make the DateTime constructor throw, and the
                            // time falls back to the default 0001-01-01 00:00:00. With fewer than
                            // 12 bytes left, both times keep that default.
                            FRTCTime = new DateTime();
                        }
                        try
                        {
                            FSendingTime =
                                new DateTime(data[9] + 2000, data[10], data[11], data[6], data[7], data[8]);
                        }
                        catch
                        {
                            FSendingTime = new DateTime();
                        }
                    }
                    break;
            }
        }

        public override String DataToString()
        {
            String value = "";
            // Times print as yyyyMMddHHmmss, so an unset time appears as 00010101000000.
            value = value + TByteArray.ConverBytesToHex(FGarminData) + "," + FRTCTime.ToString("yyyyMMddHHmmss") + "," + FSendingTime.ToString("yyyyMMddHHmmss");
            return value;
        }

        public TA1_BinaryAck Get_BinaryMsgAck()
        {
            // The casts assume MsgInfo is a TA1_MsgInfo whose Header is a TA1_Header_GPRS; any
            // other type throws.
            TA1_BinaryAck Ack = TA1_BinaryAck.MakeBinaryAck(((TA1_Header_GPRS)((TA1_MsgInfo)MsgInfo).Header).FTransactionID);
            return Ack;
        }
     }
}
