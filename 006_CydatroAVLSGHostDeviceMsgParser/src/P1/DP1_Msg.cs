/*
 * Builds the P1 message objects for text, error response and acknowledgement bodies, and creates
 * outgoing binary acknowledgements. TP1_TextMsg decodes a comma-separated text body into an
 * SP1_TextMsg through Parser, reusing TP1_ATResponseMsg.GetCommandValue to take the part after =.
 * TP1_BinaryAck.MakeBinaryAck takes the start of a P1 acknowledgement header and builds a six-byte
 * reply, which is then parsed back into a TP1_MsgInfo.
 */
using System;
using System.Collections.Generic;

using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    #region Text Messages
    /// <summary>
    /// P1 文字消息
    /// </summary>
    public class TP1_TextMsg : TBaseMsg
    {
        public byte[] Fmsg;
        private SP1_TextMsg BaseData;
        public UInt64 ModemID
        {
            get { return BaseData.ModemID; }
        }
        public TP1_BinaryAck Get_BinaryMsgAck()
        {
            TP1_BinaryAck msgack = TP1_BinaryAck.MakeBinaryAck(((TP1_Header_GPRS)((TP1_MsgInfo)this.MsgInfo).Header).FTransactionID);
            return msgack;
        }

        /// <summary>
        /// Keeps the body in Fmsg, then passes data by ref to UInt16ConvertSequela to read the
        /// leading length field before decoding data as ASCII.
        /// </summary>
        public TP1_TextMsg(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            TByteArray.UInt16ConvertSequela(ref data);
            string str = System.Text.Encoding.ASCII.GetString(data);
            BaseData = Parser(str);
        }
        /// <summary>
        /// Strips a leading $, takes the value after = and splits it on commas. With fewer than 16
        /// fields it returns a default SP1_TextMsg. Field 1 loses its first character before it is
        /// parsed as the modem ID, and fields 10 to 13 are not read.
        /// </summary>
        public static SP1_TextMsg Parser(string ATCommand)
        {

            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_TextMsg msg;
            string valuestr = TP1_ATResponseMsg.GetCommandValue(ATCommand);

            msg = new SP1_TextMsg();

            List<string> bodystrlist = TByteArray.divideSring(valuestr, ",");

            if (bodystrlist.Count >= 16)
            {
                msg.LOCIdentify = int.Parse(bodystrlist[0]);
                msg.ModemID = UInt64.Parse(bodystrlist[1].Remove(0, 1));
                try
                {
                    // Fields 2 and 14 are read as 14-digit timestamps: a four-digit year, then
                    // month, day, hour, minute and second as two digits each. Short or invalid
                    // text falls back to new DateTime(), which is DateTime.MinValue, instead of
                    // throwing.
                    msg.GPSTime = new DateTime(int.Parse(bodystrlist[2].Substring(0, 4)),
                        int.Parse(bodystrlist[2].Substring(4, 2)),
                        int.Parse(bodystrlist[2].Substring(6, 2)),
                        int.Parse(bodystrlist[2].Substring(8, 2)),
                        int.Parse(bodystrlist[2].Substring(10, 2)),
                        int.Parse(bodystrlist[2].Substring(12, 2)));
                }
                catch { msg.GPSTime = new DateTime(); }

                // Float fields are parsed with the invariant culture. Numeric fields other than the two times throw
                // on bad text.
                msg.Longitude = float.Parse(bodystrlist[3], System.Globalization.CultureInfo.InvariantCulture);
                msg.Latitude = float.Parse(bodystrlist[4], System.Globalization.CultureInfo.InvariantCulture);
                msg.Speed = float.Parse(bodystrlist[5], System.Globalization.CultureInfo.InvariantCulture);
                msg.Direction = float.Parse(bodystrlist[6], System.Globalization.CultureInfo.InvariantCulture);
                msg.Altitude = int.Parse(bodystrlist[7]);
                msg.Satellites = byte.Parse(bodystrlist[8]);

                msg.LocMessageID = ushort.Parse(bodystrlist[9]);

                try
                {
                    msg.RTCTime = new DateTime(int.Parse(bodystrlist[14].Substring(0, 4)),
                        int.Parse(bodystrlist[14].Substring(4, 2)),
                        int.Parse(bodystrlist[14].Substring(6, 2)),
                        int.Parse(bodystrlist[14].Substring(8, 2)),
                        int.Parse(bodystrlist[14].Substring(10, 2)),
                        int.Parse(bodystrlist[14].Substring(12, 2)));
                }
                catch { msg.RTCTime = new DateTime(); }
                msg.PhoneNumber = bodystrlist[15];


            }
            return msg;
        }


        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SP1_TextMsg DataToStruct()
        {
            return BaseData;
        }

    }
    #endregion

    #region Error Response

    public class TP1_ErrorResponse_Message : TErrorResponse
    {
        private byte[] FStatus;
        /// <summary>
        /// Stores the body unchanged, and DataToString renders it through
        /// TByteArray.ConvertToString.
        /// </summary>
        public TP1_ErrorResponse_Message(TP1_MsgInfo msginfo,byte[] data)
        {
            FErrorType = EErrorType.Message;
            MsgInfo = msginfo;
            FStatus = data;
        }
        public override string  DataToString()
        {
            return TByteArray.ConvertToString(FStatus);
        }
        public byte[] Status
        {
            get { return FStatus; }
        }
    }
    #endregion

    #region Acknowledgement
    /// <summary>
    /// P1 Acknowledgment Message
    /// </summary>
    public class TP1_Acknowledgement : TBaseMsg
    {
        private Int32 FStatusCode;
        public TP1_Acknowledgement(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            // The status code is read from the start of the body through Int32ConvertSequela.
            FStatusCode = TByteArray.Int32ConvertSequela(ref data);
        }
        public override string DataToString()
        {
            return FStatusCode.ToString();
        }
        public Int32 StatusCode
        {
            get { return FStatusCode; }
        }
    }

    /// <summary>
    /// P1 訊息的受信回應
    /// </summary>
    public class TP1_BinaryAck : TBaseMsg
    {
        /// <summary>
        /// Parses the bytes as a P1 message with connection type none, so the header fields become
        /// available through MsgInfo.
        /// </summary>
        public TP1_BinaryAck(byte[] data)
        {
            MsgInfo = new TP1_MsgInfo(data, EMsgConnectionType.none);
        }
        protected virtual void AnlysisMsgBody(byte[] data)
        {
        }

        public override string DataToString()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// Builds the acknowledgement for a transaction ID from the first four bytes of an
        /// acknowledgement header, followed by two zero bytes for the data length. Byte 5 keeps its
        /// default 0, so the reply is six bytes in all. The header must serialize to at least four
        /// bytes.
        /// </summary>
        public static TP1_BinaryAck MakeBinaryAck(UInt16 TransID)
        {
            TP1_Header ackheader = TP1_Header_GPRS.MakeHeader(TransID, EMsgType.P1_Acknowledgement);
            byte[] data = ackheader.DataToBytes();

            byte[] ackmsgdata = new byte[6];
            ackmsgdata[0] = data[0];
            ackmsgdata[1] = data[1];
            ackmsgdata[2] = data[2];
            ackmsgdata[3] = data[3];

            ackmsgdata[4] = 0;      //DataLength
            return new TP1_BinaryAck(ackmsgdata);
        }

    }
    #endregion
}
