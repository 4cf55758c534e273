/*
 * GPS position reports for P1 devices, in binary form over tcp and udp and as comma-separated text
 * over sms and console. The abstract GPS class parses either form into fixed-point fields, or
 * rebuilds them from an SP1_PositionMsg through Import. It turns them back into a scaled struct, a
 * comma list, a binary body or a fully framed message. The plain subclass only runs the parser.
 * The geofence subclass measures how many bytes follow the standard header and body, lets the base
 * parse first, and keeps the remainder as a TP1_ExtendPosData_GeoFence that it appends to the
 * struct and to the binary body.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    /// <summary>
    /// P1 位置訊息資料類別抽象類別(P1裝置類別)
    /// </summary>
    public abstract class TP1_PositionMsg_GPS : TP1_PositionMsg
    {
        /// <summary>
        /// GPS時:分:秒, GPS年:月:日
        /// </summary>
        private byte FGPSHour, FGPSMinute, FGPSSeconds, FGPSYear, FGPSMonth, FGPSDay;
        /// <summary>
        /// 緯度, 經度, 海拔(公尺)
        /// </summary>
        private Int32 FLatitude, FLongitude, FAltitude;
        /// <summary>
        /// 速度 KPH(0.1), 方向 360度(0.1)
        /// </summary>
        private ushort FSpeed, FDirection;
        /// <summary>
        /// 里程計 每次長度(公尺)
        /// </summary>
        private UInt32 FOdometer;
        /// <summary>
        /// HDOP精確度
        /// </summary>
        private byte FHDOP;
        /// <summary>
        /// 衛星數
        /// </summary>
        private byte FSatellites;
        /// <summary>
        /// 輸入輸入
        /// </summary>
        private ushort FIOStatus;
        /// <summary>
        /// 車輛狀態
        /// </summary>
        private byte FVehicleStatus;
        /// <summary>
        /// 類比讀數
        /// </summary>
        private ushort FAnalogInput1, FAnalogInput2;
        /// <summary>
        /// 接收時:分:秒, 年:月:日
        /// </summary>
        private byte FRTCHour, FRTCMinute, FRTCSeconds, FRTCYear, FRTCMonth, FRTCDay;
        /// <summary>
        /// 發送時:分:秒, 年:月:日
        /// </summary>
        private byte FSendingHour, FSendingMinute, FSendingSeconds, FSendingYear, FSendingMonth, FSendingDay;

        /// <summary>
        /// 起始化物件
        /// </summary>
        public TP1_PositionMsg_GPS()
        {
            // Every GPS-based message is tagged as GPSMsg here, before any subclass constructor
            // runs paser.
            FPosMsgType = EPositionMsg_MsgType.GPSMsg;
        }

        /// <summary>
        /// 取得GPS位置訊息Body的大小
        /// </summary>
        public int PositionBodySize
        {
            get
            {
                // 46 equals the bytes paser reads after the header on binary links. That is six
                // GPS time bytes, four each for latitude and longitude, three for the altitude
                // read by Int24ConvertSequela, two each for speed and direction, and four for the
                // odometer. It adds one each for HDOP and satellites, two for IO, one for vehicle
                // status, two per analog input, and six each for RTC and sending time.
                return 46;
            }
        }

        /// <summary>
        /// 取得GPS位置訊息Header的大小
        /// </summary>
        public int PositionHeadSize
        {
            get
            {
                // 12 covers the UInt64 modem ID, the UInt16 message ID and the UInt16 data length
                // that come before the body.
                return 12;
            }
        }

        /// <summary>
        /// 將資料流解析為物件
        /// </summary>
        /// <param name="msginfo">訊息資訊</param>
        /// <param name="bodyData"> 資料流設定</param>
        protected virtual void paser(TP1_MsgInfo msginfo, ref Byte[] bodyData)
        {
            MsgInfo = msginfo;

            // Binary links read fields in a fixed order, and text links map numbered fields. Any
            // other connection type leaves every field at zero apart from MsgInfo.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // The calls follow the wire order of the fields, with bodyData passed by ref
                    // to each helper in turn. The data length alone uses UInt16Convert instead of
                    // a Sequela reader, the same reader the heartbeat parser uses for its length.
                    FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
                    FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FDataLength = TByteArray.UInt16Convert(ref bodyData);
                    FGPSHour = TByteArray.ByteConvert(ref bodyData);
                    FGPSMinute = TByteArray.ByteConvert(ref bodyData);
                    FGPSSeconds = TByteArray.ByteConvert(ref bodyData);
                    FGPSYear = TByteArray.ByteConvert(ref bodyData);
                    FGPSMonth = TByteArray.ByteConvert(ref bodyData);
                    FGPSDay = TByteArray.ByteConvert(ref bodyData);
                    FLatitude = TByteArray.Int32ConvertSequela(ref bodyData);
                    FLongitude = TByteArray.Int32ConvertSequela(ref bodyData);
                    FAltitude = TByteArray.Int24ConvertSequela(ref bodyData);
                    FSpeed = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FDirection = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FOdometer = TByteArray.UInt32ConvertSequela(ref bodyData);
                    FHDOP = TByteArray.ByteConvert(ref bodyData);
                    FSatellites = TByteArray.ByteConvert(ref bodyData);
                    FIOStatus = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FVehicleStatus = TByteArray.ByteConvert(ref bodyData);
                    FAnalogInput1 = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FAnalogInput2 = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FRTCHour = TByteArray.ByteConvert(ref bodyData);
                    FRTCMinute = TByteArray.ByteConvert(ref bodyData);
                    FRTCSeconds = TByteArray.ByteConvert(ref bodyData);
                    FRTCYear = TByteArray.ByteConvert(ref bodyData);
                    FRTCMonth = TByteArray.ByteConvert(ref bodyData);
                    FRTCDay = TByteArray.ByteConvert(ref bodyData);
                    FSendingHour = TByteArray.ByteConvert(ref bodyData);
                    FSendingMinute = TByteArray.ByteConvert(ref bodyData);
                    FSendingSeconds = TByteArray.ByteConvert(ref bodyData);
                    FSendingYear = TByteArray.ByteConvert(ref bodyData);
                    FSendingMonth = TByteArray.ByteConvert(ref bodyData);
                    FSendingDay = TByteArray.ByteConvert(ref bodyData);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string rawData = Encoding.Unicode.GetString(bodyData);
                    List<string> d = TByteArray.divideSring(rawData, ",");

                    // Text needs at least 14 fields, otherwise nothing is set. HDOP, vehicle
                    // status and sending time have no text field and stay 0.
                    if (d.Count >= 14)
                    {
                        FModemID = Convert.ToUInt64(d[0]);
                        // A 14-character timestamp is read as yyyyMMddHHmmss, so "20230415123045"
                        // gives year 23, month 4, day 15 and 12:30:45. Any other length leaves the
                        // GPS time at zero.
                        if (d[1].Length == 14)
                        {
                            FGPSYear = (byte)(Convert.ToInt32(d[1].Substring(0, 4)) - 2000);
                            FGPSMonth = Convert.ToByte(d[1].Substring(4, 2));
                            FGPSDay = Convert.ToByte(d[1].Substring(6, 2));
                            FGPSHour = Convert.ToByte(d[1].Substring(8, 2));
                            FGPSMinute = Convert.ToByte(d[1].Substring(10, 2));
                            FGPSSeconds = Convert.ToByte(d[1].Substring(12, 2));
                        }

                        // Longitude comes before latitude in the text. Degrees are scaled to fixed
                        // point with the invariant culture, so "121.56543" becomes 12156543. Speed
                        // and direction keep one decimal, so "45.6" becomes 456.
                        FLongitude = (Int32)(Convert.ToSingle(d[2], System.Globalization.CultureInfo.InvariantCulture) * 100000);
                        FLatitude = (Int32)(Convert.ToSingle(d[3], System.Globalization.CultureInfo.InvariantCulture) * 100000);
                        FSpeed = (ushort)(Convert.ToSingle(d[4], System.Globalization.CultureInfo.InvariantCulture) * 10);
                        FDirection = (ushort)(Convert.ToSingle(d[5], System.Globalization.CultureInfo.InvariantCulture) * 10);
                        FAltitude = Convert.ToInt32(d[6]);
                        FSatellites = Convert.ToByte(d[7]);
                        FMessageID = Convert.ToUInt16(d[8]);

                        // Field 9 forms the high byte and field 10 the low byte. For example, "3"
                        // and "5" give 0x0305 (773), which DataToStruct splits back into input 5
                        // and output 3 on a little-endian machine.
                        FIOStatus = Convert.ToUInt16((Convert.ToUInt16(d[9]) << 8) + Convert.ToUInt16(d[10]));
                        // Analog readings keep three decimals, so "12.345" becomes 12345.
                        FAnalogInput1 = (ushort)(Convert.ToSingle(d[11], System.Globalization.CultureInfo.InvariantCulture) * 1000);
                        FAnalogInput2 = (ushort)(Convert.ToSingle(d[12], System.Globalization.CultureInfo.InvariantCulture) * 1000);

                        if (d[13].Length == 14)
                        {
                            FRTCYear = (byte)(Convert.ToInt32(d[13].Substring(0, 4)) - 2000);
                            FRTCMonth = Convert.ToByte(d[13].Substring(4, 2));
                            FRTCDay = Convert.ToByte(d[13].Substring(6, 2));
                            FRTCHour = Convert.ToByte(d[13].Substring(8, 2));
                            FRTCMinute = Convert.ToByte(d[13].Substring(10, 2));
                            FRTCSeconds = Convert.ToByte(d[13].Substring(12, 2));
                        }

                        if (d.Count >= 15)
                        {
                            // The optional 15th field is scaled by 1000, so "1.5" becomes 1500;
                            // without it the odometer stays 0.
                            FOdometer = (uint)(Convert.ToDouble(d[14], System.Globalization.CultureInfo.InvariantCulture) * 1000);
                        }
                    }
                    break;
            }





        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            // Fields are listed comma-separated in binary wire order, header first, as raw stored
            // numbers rather than scaled units.
            string s = "";
            s += FModemID.ToString() + ",";
            s += FMessageID.ToString() + ",";
            s += FDataLength.ToString() + ",";
            s += FGPSHour.ToString() + ",";
            s += FGPSMinute.ToString() + ",";
            s += FGPSSeconds.ToString() + ",";
            s += FGPSYear.ToString() + ",";
            s += FGPSMonth.ToString() + ",";
            s += FGPSDay.ToString() + ",";
            s += FLatitude.ToString() + ",";
            s += FLongitude.ToString() + ",";
            s += FAltitude.ToString() + ",";
            s += FSpeed.ToString() + ",";
            s += FDirection.ToString() + ",";
            s += FOdometer.ToString() + ",";
            s += FHDOP.ToString() + ",";
            s += FSatellites.ToString() + ",";
            s += FIOStatus.ToString() + ",";
            s += FVehicleStatus.ToString() + ",";
            s += FAnalogInput1.ToString() + ",";
            s += FAnalogInput2.ToString() + ",";
            s += FRTCHour.ToString() + ",";
            s += FRTCMinute.ToString() + ",";
            s += FRTCSeconds.ToString() + ",";
            s += FRTCYear.ToString() + ",";
            s += FRTCMonth.ToString() + ",";
            s += FRTCDay.ToString() + ",";
            s += FSendingHour.ToString() + ",";
            s += FSendingMinute.ToString() + ",";
            s += FSendingSeconds.ToString() + ",";
            s += FSendingYear.ToString() + ",";
            s += FSendingMonth.ToString() + ",";
            s += FSendingDay.ToString();
            return s;
        }

        /// <summary>
        /// 將P1的GPS資料轉換成交換管理的資訊
        /// </summary>
        /// <returns>結構資料</returns>
        public virtual SP1_PositionMsg DataToStruct()
        {
            SP1_PositionMsg s = new SP1_PositionMsg();

            s.ModemID = FModemID;
            s.MessageID = FMessageID;

            try
            {
                // The time bytes can form an invalid date, for example month 0 when a text message
                // had no usable timestamp. DateTime then throws, the empty catch swallows it, and
                // GPSTime keeps its default value. The RTC and sending times below follow the same
                // rule.
                s.GPSTime = new DateTime(FGPSYear + 2000, FGPSMonth, FGPSDay, FGPSHour, FGPSMinute, FGPSSeconds);
            }
            catch
            {
            }

            // Fixed-point values return to units. For example, 12156543 × 0.00001 gives about
            // 121.56543 degrees, speed 456 × 0.1 gives 45.6, HDOP 12 gives 1.2, and analog 12345 ×
            // 0.001 gives 12.345.
            s.Latitude = FLatitude * 0.00001f;
            s.Longitude = FLongitude * 0.00001f;
            s.Altitude = FAltitude;
            s.Speed = FSpeed * 0.1f;
            s.Direction = FDirection * 0.1f;
            s.Odometer = (int)FOdometer;
            s.HDOP = FHDOP * 0.1f;
            s.Satellites = FSatellites;
            // BitConverter uses the machine byte order. On little-endian hardware io[0] is the low
            // byte (input) and io[1] the high byte (output), matching how Import and the text
            // parser combine them.
            byte[] io = BitConverter.GetBytes(FIOStatus);
            s.IOInput = io[0];
            s.IOOutput = io[1];
            s.VehicleStatus = FVehicleStatus;
            s.AnalogInput1 = FAnalogInput1 * 0.001f;
            s.AnalogInput2 = FAnalogInput2 * 0.001f;

            try
            {
                s.RTCTime = new DateTime(FRTCYear + 2000, FRTCMonth, FRTCDay, FRTCHour, FRTCMinute, FRTCSeconds);
            }
            catch
            {
            }

            try
            {
                s.SendingTime = new DateTime(FSendingYear + 2000, FSendingMonth, FSendingDay, FSendingHour, FSendingMinute, FSendingSeconds);
            }
            catch
            {
            }

            // The plain GPS struct carries no extension; the geofence subclass fills it in after
            // calling this.
            s.ExtendPosData = null;
            return s;
        }

        /// <summary>
        /// 匯入交換的資訊
        /// </summary>
        /// <param name="PosData">位置訊息結構資訊</param>
        public virtual void Import(SP1_PositionMsg PosData)
        {

            // Import reverses DataToStruct: years are stored as an offset from 2000 and scaled
            // values are multiplied back, so latitude 121.56543 becomes 12156543. In the default
            // unchecked context, values that do not fit the byte or ushort targets wrap around.
            FGPSHour = (byte)PosData.GPSTime.Hour;
            FGPSMinute = (byte)PosData.GPSTime.Minute;
            FGPSSeconds = (byte)PosData.GPSTime.Second;
            FGPSYear = (byte)(PosData.GPSTime.Year - 2000);
            FGPSMonth = (byte)PosData.GPSTime.Month;
            FGPSDay = (byte)PosData.GPSTime.Day;

            FLatitude = (Int32)(PosData.Latitude * 100000);
            FLongitude = (Int32)(PosData.Longitude * 100000);
            FAltitude = (Int32)PosData.Altitude;
            FSpeed = (ushort)(PosData.Speed * 10);
            FDirection = (ushort)(PosData.Direction * 10);
            FOdometer = (uint)PosData.Odometer;
            FHDOP = (byte)(PosData.HDOP * 10);
            FSatellites = (byte)PosData.Satellites;

            // Output goes to the high byte and input to the low byte, the layout DataToStruct
            // unpacks.
            FIOStatus = (ushort)((PosData.IOOutput << 8) + PosData.IOInput);
            FVehicleStatus = (byte)PosData.VehicleStatus;
            FAnalogInput1 = (ushort)(PosData.AnalogInput1 * 1000);
            FAnalogInput2 = (ushort)(PosData.AnalogInput2 * 1000);

            FRTCHour = (byte)PosData.RTCTime.Hour;
            FRTCMinute = (byte)PosData.RTCTime.Minute;
            FRTCSeconds = (byte)PosData.RTCTime.Second;
            FRTCYear = (byte)(PosData.RTCTime.Year - 2000);
            FRTCMonth = (byte)PosData.RTCTime.Month;
            FRTCDay = (byte)PosData.RTCTime.Day;

            // The sending time does not come from PosData; it is read from the local clock when
            // Import runs.
            FSendingHour = (byte)DateTime.Now.Hour;
            FSendingMinute = (byte)DateTime.Now.Minute;
            FSendingSeconds = (byte)DateTime.Now.Second;
            FSendingYear = (byte)(DateTime.Now.Year - 2000);
            FSendingMonth = (byte)DateTime.Now.Month;
            FSendingDay = (byte)DateTime.Now.Day;
        }

        /// <summary>
        /// 取得二進位的媒體元件狀態
        /// </summary>
        /// <returns>二進位的媒體訊息</returns>
        public virtual Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            using (BinaryWriter bw = new BinaryWriter(ms))
            {
                // The body is written in the same order paser reads it on binary links, so for a
                // plain position its length is PositionBodySize.
                bw.Write(FGPSHour);
                bw.Write(FGPSMinute);
                bw.Write(FGPSSeconds);
                bw.Write(FGPSYear);
                bw.Write(FGPSMonth);
                bw.Write(FGPSDay);
                bw.Write(TByteArray.GetBytesSequela(FLatitude));
                bw.Write(TByteArray.GetBytesSequela(FLongitude));
                bw.Write(TByteArray.GetBytes24byteSequeal(FAltitude));
                bw.Write(TByteArray.GetBytesSequela(FSpeed));
                bw.Write(TByteArray.GetBytesSequela(FDirection));
                bw.Write(TByteArray.GetBytesSequela(FOdometer));
                bw.Write(FHDOP);
                bw.Write(FSatellites);
                bw.Write(TByteArray.GetBytesSequela(FIOStatus));
                bw.Write(FVehicleStatus);
                bw.Write(TByteArray.GetBytesSequela(FAnalogInput1));
                bw.Write(TByteArray.GetBytesSequela(FAnalogInput2));
                bw.Write(FRTCHour);
                bw.Write(FRTCMinute);
                bw.Write(FRTCSeconds);
                bw.Write(FRTCYear);
                bw.Write(FRTCMonth);
                bw.Write(FRTCDay);
                bw.Write(FSendingHour);
                bw.Write(FSendingMinute);
                bw.Write(FSendingSeconds);
                bw.Write(FSendingYear);
                bw.Write(FSendingMonth);
                bw.Write(FSendingDay);
            }
            return ms.ToArray();
        }

        /// <summary>
        /// 取得位置訊息(Get Position Message)
        /// </summary>
        /// <param name="TransactionID"> 交易代碼</param>
        /// <param name="FModemID"> Modem ID</param>
        /// <param name="FMessageID"> P1 Massage Code</param>
        /// <returns> P1 Command Request binary</returns>
        public Byte[] Get_PositionMsg(UInt16 TransactionID, UInt64 FModemID, EMessageID FMessageID)
        {
            MemoryStream command = new MemoryStream();

            using (BinaryWriter bWriter = new BinaryWriter(command))
            {
                Byte[] body = this.GetBinary();
                // For a plain position the body is 46 bytes, so the length field holds 46; a
                // geofence message with an extension adds that extension's bytes.
                UInt16 dataLength = (UInt16)body.Length;
                // The frame is the transaction ID, two constant bytes 0x00 and 0x02, the modem ID,
                // the message ID, the body length and the body. The length goes through
                // BitConverter in machine byte order, not through GetBytesSequela. The FModemID
                // and FMessageID parameters hide the fields of the same names, so the caller's
                // values are written rather than the parsed ones.
                bWriter.Write(TByteArray.GetBytesSequela(TransactionID));
                bWriter.Write((byte)0x00);
                bWriter.Write((byte)0x02);
                bWriter.Write(TByteArray.GetBytesSequela(FModemID));
                bWriter.Write(TByteArray.GetBytesSequela((UInt16)((int)FMessageID)));
                bWriter.Write(BitConverter.GetBytes(dataLength));
                bWriter.Write(body);
            }

            return command.ToArray();
        }
    }

    /// <summary>
    /// 無偏移的位置訊息資料類別(P1裝置類別)
    /// </summary>
    public class TP1_PositionMsg_MsgPos : TP1_PositionMsg_GPS
    {
        /// <summary>
        /// 起始化物件
        /// </summary>
        public TP1_PositionMsg_MsgPos() { }

        /// <summary>
        /// 起始化物件(依據訊息來解析物件)
        /// </summary>
        /// <param name="msginfo">訊息資訊物件</param>
        /// <param name="bodyData"> Modem ID 為 8 個 BYTES，Message Code 為 2 個 BYTES</param>
        public TP1_PositionMsg_MsgPos(TP1_MsgInfo msginfo, Byte[] bodyData)
            : base()
        {
            // All parsing is done by the inherited paser; this class adds no fields.
            paser(msginfo, ref bodyData);
        }
    }

    /// <summary>
    /// Geofence 的位置訊息資料類別(P1裝置類別)
    /// </summary>
    public class TP1_PositionMsg_Geofence : TP1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until paser or Import supplies an extension.
        /// </summary>
        private TP1_ExtendPosData_GeoFence BaseData;

        /// <summary>
        /// 起始化物件
        /// </summary>
        public TP1_PositionMsg_Geofence() { }

        /// <summary>
        /// 起始化物件(依據訊息來解析物件)
        /// </summary>
        /// <param name="msginfo">訊息資訊物件</param>
        /// <param name="bodyData"> Modem ID 為 8 個 BYTES，Message Code 為 2 個 BYTES</param>
        public TP1_PositionMsg_Geofence(TP1_MsgInfo msginfo, Byte[] bodyData)
            : base()
        {
            paser(msginfo, ref bodyData);
        }

        /// <summary>
        /// 將資料流解析為物件(實作解析工作)
        /// </summary>
        /// <param name="msginfo">訊息資訊</param>
        /// <param name="bodyData"> 資料流設定</param>
        protected override void paser(TP1_MsgInfo msginfo, ref Byte[] bodyData)
        {
            // The extension length is measured before base.paser, which receives bodyData by ref
            // and may replace it. A 59-byte binary message gives 59 − 46 − 12 = 1 extension byte.
            Int32 i = bodyData.Length;
            Int32 ExtendLength = i - PositionBodySize - PositionHeadSize;
            base.paser(msginfo, ref bodyData);

            // On sms and console, the text branch of base.paser leaves bodyData as it was. This
            // check then passes, and the geofence constructor reads its index from the full text.
            if (bodyData.Length >= ExtendLength)
            {
                BaseData = new TP1_ExtendPosData_GeoFence(msginfo, bodyData, ExtendLength);
            }
        }
        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            // The comma after the base fields is added even when there is no extension, which
            // leaves a trailing comma.
            string s = base.DataToString()+",";
            if (BaseData != null)
            {
                s += BaseData.DataToString();
            }
            return s;
        }

        /// <summary>
        /// 將P1的GPS資料轉換成交換管理的資訊
        /// </summary>
        /// <returns>結構資料</returns>
        public override SP1_PositionMsg DataToStruct()
        {
            SP1_PositionMsg s = base.DataToStruct();
            // The struct carries the same extension object, not a copy.
            s.ExtendPosData = BaseData;
            return s;
        }

        /// <summary>
        /// 匯入交換的資訊
        /// </summary>
        /// <param name="PosData">位置訊息結構資訊</param>
        public override void Import(SP1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // An extension of any other type makes this cast throw InvalidCastException. A
                // null extension keeps the current BaseData.
                BaseData = (TP1_ExtendPosData_GeoFence)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 取得二進位的媒體元件狀態
        /// </summary>
        /// <returns>二進位的媒體訊息</returns>
        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            using (BinaryWriter bw = new BinaryWriter(ms))
            {
                // The base body comes first and the extension bytes follow it, the order the
                // parsing constructor expects when it splits the message.
                bw.Write(base.GetBinary());
                // BaseData stays null when the parse was skipped or Import received no extension.
                // In that case only the base body is written.
                if (BaseData != null)
                {
                    bw.Write(BaseData.GetBinary());
                }
            }
            return ms.ToArray();
        }
    }
}
