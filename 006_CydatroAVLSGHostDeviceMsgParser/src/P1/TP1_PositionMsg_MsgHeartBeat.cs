/*
 * Builds and parses P1 heartbeat messages, which carry only an RTC time after the usual header. A
 * heartbeat can be created from a struct, from a DateTime or from received bytes, and only tcp and
 * udp bytes are parsed. Get_Heartbeat frames the time bytes with the same header layout the
 * position messages use. DataToStruct and DataToString expose the stored values.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{ 
    /// <summary>
    /// P1裝置心跳訊息類別
    /// </summary>
    public class TP1_PositionMsg_MsgHeartBeat : TP1_PositionMsg
    {
        /// <summary>
        /// 存放心跳狀態的結構
        /// </summary>
        private SP1_PosCommand_Heartbeat BaseData;

        /// <summary>
        /// 起始心跳訊息
        /// </summary>
        /// <param name="HeartbeatData">讀取心跳結構</param>
        public TP1_PositionMsg_MsgHeartBeat(SP1_PosCommand_Heartbeat HeartbeatData)
        {
            // The struct is stored as given; FPosMsgType is set only by the parsing constructor.
            this.BaseData = HeartbeatData;
        }

        /// <summary>
        /// 起始心跳訊息
        /// </summary>
        /// <param name="RTCTime">RTC時間</param>
        public TP1_PositionMsg_MsgHeartBeat(DateTime RTCTime)
        {
            // Each DateTime part is narrowed to a byte, in the field order GetBinary later writes.
            this.BaseData.RTCHour = (byte)RTCTime.Hour;
            this.BaseData.RTCMinute =(byte) RTCTime.Minute;
            this.BaseData.RTCSeconds =(byte) RTCTime.Second;
            // Only the last two digits of the year are kept, so for example 2023 becomes 23. The
            // parsing constructor below also passes this byte straight to DateTime as the year.
            this.BaseData.RTCYear = (byte)(RTCTime.Year % 100);
            this.BaseData.RTCMonth = (byte)RTCTime.Month;
            this.BaseData.RTCDay = (byte)RTCTime.Day;
        }

        /// <summary>
        /// 起始心跳訊息(依據訊息來解析物件)
        /// </summary>
        /// <param name="msginfo">訊息資訊物件</param>
        /// <param name="bodyData"> Modem ID 為 8 個 BYTES，Message Code 為 2 個 BYTES</param>
        public TP1_PositionMsg_MsgHeartBeat(TP1_MsgInfo msginfo, Byte[] bodyData)
        {
            FPosMsgType = EPositionMsg_MsgType.HeartBeatMsg;

            // sms, console and any other connection type are not parsed, which leaves MsgInfo
            // unset and every field at its default.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    MsgInfo = msginfo;
                    FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
                    FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);
                    // The length is read low byte first, as in the position parser and as
                    // Get_Heartbeat writes it.
                    FDataLength = TByteArray.UInt16Convert(ref bodyData);
                    // Six time bytes follow the 12-byte header in hour, minute, second, year,
                    // month, day order, the same order GetBinary writes.
                    BaseData.RTCHour = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCMinute = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCSeconds = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCYear = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCMonth = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCDay = TByteArray.ByteConvert(ref bodyData);
                    // Constructing this DateTime rejects an impossible year, month, day or time by
                    // throwing ArgumentOutOfRangeException out of the constructor. A zero year
                    // byte or month 13 therefore means no heartbeat object is created.
                    DateTime d = new DateTime(BaseData.RTCYear,
                                                BaseData.RTCMonth,
                                                BaseData.RTCDay,
                                                BaseData.RTCHour,
                                                BaseData.RTCMinute,
                                                BaseData.RTCSeconds);
                    break;
            }
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            // The header values come first, comma-separated, followed by the struct's own text.
            string s = "";
            s += FModemID.ToString() + ",";
            s += FMessageID.ToString() + ",";
            s += FDataLength.ToString() + ",";
            s += BaseData.DataToString();
            return s;
        }

        /// <summary>
        /// 將結構轉成交換物件結構
        /// </summary>
        /// <returns>結構資訊</returns>
        public SP1_PosCommand_Heartbeat DataToStruct() 
        {
            return this.BaseData;
        }
        
        /// <summary>
        /// 取得二進位的媒體元件狀態
        /// </summary>
        /// <returns>二進位的媒體訊息</returns>
        private Byte[] GetBinary()
        {
            // Writes the six time fields in the order the parser reads them; this is the body
            // whose length Get_Heartbeat records.
            MemoryStream ms = new MemoryStream();
            using (BinaryWriter bw = new BinaryWriter(ms))
            {
                bw.Write(BaseData.RTCHour);
                bw.Write(BaseData.RTCMinute);
                bw.Write(BaseData.RTCSeconds);
                bw.Write(BaseData.RTCYear);
                bw.Write(BaseData.RTCMonth);
                bw.Write(BaseData.RTCDay);
            }
            return ms.ToArray();
        }

        /// <summary>
        /// The frame matches Get_PositionMsg: transaction ID, the constant bytes 0x00 and 0x02, the
        /// FModemID argument, the HeartBeat message ID, the body length in machine byte order, and
        /// the time body. The FModemID argument is written rather than the stored field of the same
        /// name, which it hides.
        /// </summary>
        public Byte[] Get_Heartbeat(UInt16 TransactionID, UInt64 FModemID)
        {
            MemoryStream command = new MemoryStream();

            using (BinaryWriter bWriter = new BinaryWriter(command))
            {
                Byte[] body = this.GetBinary();
                UInt16 dataLength = (UInt16)body.Length;
                bWriter.Write(TByteArray.GetBytesSequela(TransactionID));
                bWriter.Write((byte)0x00);
                bWriter.Write((byte)0x02);
                bWriter.Write(TByteArray.GetBytesSequela(FModemID));
                bWriter.Write(TByteArray.GetBytesSequela((UInt16)(EMessageID.HeartBeat)));
                bWriter.Write(BitConverter.GetBytes(dataLength));
                bWriter.Write(body);
            }
            return command.ToArray();
        }

    }
}
