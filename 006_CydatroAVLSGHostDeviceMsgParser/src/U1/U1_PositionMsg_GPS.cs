/*
 * Parses and builds position reports that carry a GPS fix, odometer, IO and analog readings, and
 * three six-byte timestamps (GPS, RTC and sending). The abstract base reads one of two inputs into
 * raw integer fields: a binary body from TCP or UDP, or a comma-separated Unicode text from SMS or
 * console. DataToStruct scales those fields into an SU1_PositionMsg, Import does the reverse, and
 * GetBinary and Get_PositionMsg write them back in the binary layout. Each subclass pairs the base
 * with one extension object, built from the bytes past the 46-byte body, and appends it to the
 * string, struct and binary forms. Subclass parsers call the base parser first, because the
 * extension length comes from the data length it reads.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.IO;

using Cydatro.AVLS.GHost.Utility.ByteStr;
using Cydatro.AVLS.GHost.Utility;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// Keeps every field in its raw wire form, as scaled integers and year-minus-2000 bytes;
    /// conversion to real units happens only in DataToStruct and Import. An instance is filled
    /// either by paser, through a parsing subclass constructor, or by Import. Both write the same
    /// private fields, so whichever ran last decides what GetBinary and DataToString emit.
    /// </summary>
    public abstract class TU1_PositionMsg_GPS : TU1_PositionMsg
    {
        /// <summary>
        /// 将Position Message按照ReportType分类，产生相应的 TU1_PositionMsg_GPS_MsgPos 
        /// </summary>
        public static TU1_PositionMsg_GPS GetInstance(EMsgReportType ReportType)
        {
            // Only Position and GeoFence map to a subclass here; any other report type yields
            // null, so callers must check the result. The instance comes back empty from the
            // parameterless constructor, and from outside it can only be filled through Import,
            // because paser is protected.
            switch (ReportType)
            {
                case EMsgReportType.Position:
                    return new TU1_PositionMsg_MsgPos();
                case EMsgReportType.GeoFence:
                    return new TU1_PositionMsg_Geofence();
                default:
                    return null;
            }
        }


        #region Positon Mesage Struct
        /// <summary>
        /// GTM22位置信息数据格式
        /// </summary>

        #region FDataLength

        private Byte FGPSHour;
        private Byte FGPSMinute;
        private Byte FGPSSeconds;
        private Byte FGPSYear;
        private Byte FGPSMonth;
        private Byte FGPSDay;
        /// <summary>
        /// Latitude in units of 0.00001 degree: DataToStruct multiplies by 0.00001 and Import by
        /// 100000, so 22.54321 degrees is stored as 2254321.
        /// </summary>
        private Int32 FLatitude;//纬度 10-3
        /// <summary>
        /// Same 0.00001-degree scale as FLatitude, signed so that negative coordinates fit.
        /// </summary>
        private Int32 FLongitude;//经度 10-3
        /// <summary>
        /// Travels as three bytes on the wire, so only values that fit in 24 bits survive a round
        /// trip through GetBinary and paser.
        /// </summary>
        private Int32 FAltitude;//高度 24bit
        /// <summary>
        /// Tenths: DataToStruct multiplies by 0.1, so a stored 100 becomes 10.0.
        /// </summary>
        private UInt16 FSpeed;//速度   
        /// <summary>
        /// Tenths, as with FSpeed: 905 stands for 90.5.
        /// </summary>
        private UInt16 FDirection;//方向
        private UInt32 FOdometer;//里程
        /// <summary>
        /// Tenths, scaled by 0.1 in DataToStruct; the text path never sets it.
        /// </summary>
        private Byte FHDOP;//水平精度（分位）
        private Byte FSatellites;//卫星数
        /// <summary>
        /// The low byte holds the inputs and the high byte the outputs; the text parser and Import
        /// build it this way and DataToStruct splits it again.
        /// </summary>
        private UInt16 FIOStatus;//IO状态
        private Byte FVehicleStatus;//车辆状态
        /// <summary>
        /// Thousandths: 12345 stands for 12.345 in DataToStruct, and the ushort caps the scaled
        /// value at 65.535.
        /// </summary>
        private UInt16 FAnalogInput1;//模拟输入0-311位
        private UInt16 FAnalogInput2;//模拟输入0-65.535位
        /// <summary>
        /// RTC time uses the same six-byte layout as the GPS time, with the year stored minus 2000.
        /// </summary>
        private Byte FRTCHour;
        private Byte FRTCMinute;
        private Byte FRTCSeconds;
        private Byte FRTCYear;
        private Byte FRTCMonth;
        private Byte FRTCDay;
        /// <summary>
        /// Sending time is filled from the binary body, or by Import from the local clock; the text
        /// path leaves it untouched.
        /// </summary>
        private Byte FSendingHour;
        private Byte FSendingMinute;
        private Byte FSendingSeconds;
        private Byte FSendingYear;
        private Byte FSendingMonth;
        private Byte FSendingDay;
        #endregion

        #endregion

        #region 数据节大小

        /// <summary>
        /// 位置消息体大小
        /// </summary>
        public static Int32 PositionBodySize
        {
            // 46 is the sum of the widths GetBinary writes. That is 6 GPS time bytes, 4 latitude,
            // 4 longitude, 3 altitude, 2 speed, 2 direction, 4 odometer, 1 HDOP, 1 satellites, 2
            // IO, 1 vehicle status, 2 and 2 analog, then 6 RTC and 6 sending bytes. Subclasses
            // subtract it from the data length to size their extension, so any change to the body
            // layout must change this number too.
            get
            {
                //GPS报文体大小
                return 46;
            }
        }

        /// <summary>
        /// 消息头大小
        /// </summary>
        public static Int32 PositionHeadSize
        {
            get
            {
                // Matches the three head fields that paser reads first on TCP/UDP: an 8-byte modem
                // ID, a 2-byte message ID and a 2-byte data length.
                return 12;
            }
        }

        #endregion

        #region 构造函数
        /// <summary>
        /// 构造函数，初始化消息类型
        /// </summary>
        public TU1_PositionMsg_GPS()
        {
            // Runs before the body of every subclass constructor, so the message type is already
            // GPS when a parsing constructor calls paser.
            FPosMsgType = EPositionMsg_MsgType.GPSMsg;
        }

        /// <summary>
        /// 解析Position Msg的数据流
        /// </summary>
        /// <param name="msginfo">消息头</param>
        /// <param name="bodyData">消息体</param>
        protected virtual void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            // The header is kept on the instance; in this method only its ConnectionType steers
            // the parse below.
            this.MsgInfo = msginfo;

            // A connection type outside these four cases leaves every field except MsgInfo
            // unchanged.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // Binary path: fields are read in exactly the order GetBinary writes them,
                    // preceded by the 12-byte head. Each helper receives bodyData by ref, and
                    // reordering any read would shift every later field.
                    FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
                    FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FDataLength = TByteArray.UInt16ConvertSequela(ref bodyData);

                    // The six GPS time bytes come in hour, minute, second, year, month, day order,
                    // which differs from the year-first order of the text stamp.
                    FGPSHour = TByteArray.ByteConvert(ref bodyData);
                    FGPSMinute = TByteArray.ByteConvert(ref bodyData);
                    FGPSSeconds = TByteArray.ByteConvert(ref bodyData);
                    FGPSYear = TByteArray.ByteConvert(ref bodyData);
                    FGPSMonth = TByteArray.ByteConvert(ref bodyData);
                    FGPSDay = TByteArray.ByteConvert(ref bodyData);

                    FLatitude = TByteArray.Int32ConvertSequela(ref bodyData);
                    FLongitude = TByteArray.Int32ConvertSequela(ref bodyData);
                    // Altitude takes three bytes, so the fields after it start three bytes on
                    // rather than four.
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
                // Text path, used for SMS and console messages, where the body is a
                // comma-separated list instead of binary.
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // Decoded as UTF-16 little-endian (Encoding.Unicode), so each character
                    // occupies two bytes of bodyData; a body sent as single-byte text would not
                    // split into the expected fields.
                    string strdata = Encoding.Unicode.GetString(bodyData);
                    List<string> lisdata = TByteArray.divideSring(strdata, ",");
                    // With fewer than 14 fields, every field stays untouched and no error is
                    // raised; index 14, the odometer, is optional. FDataLength, altitude, HDOP,
                    // vehicle status and the sending time are never set on this path.
                    if (lisdata.Count >= 14)
                    {
                        // The Parse methods throw FormatException or OverflowException on bad
                        // text, and nothing here catches them, so one malformed field aborts the
                        // whole parse.
                        FModemID = UInt64.Parse(lisdata[0]);
                        // The stamp must be exactly 14 digits, year first, as yyyyMMddHHmmss; any
                        // other length skips the GPS time and leaves those bytes as they were.
                        if (lisdata[1].Length == 14)
                        {
                            // The four-digit year is stored minus 2000 so that it fits in a byte;
                            // the cast keeps only the low 8 bits, so years before 2000 or after
                            // 2255 wrap around.
                            FGPSYear = (Byte)(int.Parse(lisdata[1].Substring(0, 4)) - 2000);
                            FGPSMonth = Byte.Parse(lisdata[1].Substring(4, 2));
                            FGPSDay = Byte.Parse(lisdata[1].Substring(6, 2));
                            FGPSHour = Byte.Parse(lisdata[1].Substring(8, 2));
                            FGPSMinute = Byte.Parse(lisdata[1].Substring(10, 2));
                            FGPSSeconds = Byte.Parse(lisdata[1].Substring(12, 2));
                        }
                        // Field 2 is longitude and field 3 latitude, the reverse of the binary
                        // order. Degrees are scaled to 0.00001 units and truncated, so
                        // "121.123456" becomes 12112345.
                        FLongitude = (Int32)(double.Parse(lisdata[2]) * 100000d);
                        FLatitude = (Int32)(double.Parse(lisdata[3]) * 100000d);
                        // The text speed is multiplied by 10000 and divided by 3600: "36" gives
                        // 360000 / 3600 = 100, which DataToStruct reports as 10.0.
                        // Convert.ToUInt16 rounds to the nearest value instead of truncating, and
                        // throws OverflowException outside 0 to 65535.
                        FSpeed = Convert.ToUInt16((float.Parse(lisdata[4]) * 10000f) / 3600d);
                        // Heading to tenths, truncated: "90.56" gives 905.
                        FDirection = (UInt16)(float.Parse(lisdata[5]) * 10);
                        // Field 6 is skipped; field 7 is the satellite count.
                        FSatellites = Byte.Parse(lisdata[7]);
                        FMessageID = UInt16.Parse(lisdata[8]);
                        // Field 9 becomes the low (input) byte and field 10 the high (output)
                        // byte: inputs "3" and outputs "1" give (1 << 8) + 3 = 259.
                        FIOStatus = (UInt16)((UInt16.Parse(lisdata[10]) << 8) + UInt16.Parse(lisdata[9]));
                        // Analog text to thousandths, truncated: "12.3456" gives 12345.
                        FAnalogInput1 = (UInt16)(double.Parse(lisdata[11]) * 1000d);
                        FAnalogInput2 = (UInt16)(double.Parse(lisdata[12]) * 1000d);

                        // Same 14-digit stamp rule as field 1, applied to the RTC time.
                        if (lisdata[13].Length == 14)
                        {
                            FRTCYear = (Byte)(int.Parse(lisdata[13].Substring(0, 4)) - 2000);
                            FRTCMonth = Byte.Parse(lisdata[13].Substring(4, 2));
                            FRTCDay = Byte.Parse(lisdata[13].Substring(6, 2));
                            FRTCHour = Byte.Parse(lisdata[13].Substring(8, 2));
                            FRTCMinute = Byte.Parse(lisdata[13].Substring(10, 2));
                            FRTCSeconds = Byte.Parse(lisdata[13].Substring(12, 2));
                        }
                        // The odometer is read as a plain integer with no scaling, and only when a
                        // fifteenth field exists; otherwise FOdometer keeps its previous value.
                        if (lisdata.Count > 14)
                        {
                            FOdometer = UInt32.Parse(lisdata[14]);
                        }
                    }
                    break;
            }
            
        }
        #endregion

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            // Writes the 33 raw fields in binary body order, head fields first, as unscaled
            // integers: latitude appears as 2254321 rather than 22.54321, and years as their
            // offsets from 2000.
            StringBuilder strb = new StringBuilder(512);

            strb.Append(FModemID.ToString());                                          //ulong
            strb.Append(",");
            strb.Append(FMessageID.ToString());                                         //ushort
            strb.Append(",");
            strb.Append(FDataLength.ToString());                                       //ushort
            strb.Append(",");
            strb.Append(FGPSHour.ToString());                                          //byte
            strb.Append(",");
            strb.Append(FGPSMinute.ToString());                                        //byte
            strb.Append(",");
            strb.Append(FGPSSeconds.ToString());                                       //byte
            strb.Append(",");
            strb.Append(FGPSYear.ToString());                                          //byte
            strb.Append(",");
            strb.Append(FGPSMonth.ToString());                                         //byte
            strb.Append(",");
            strb.Append(FGPSDay.ToString());                                           //byte
            strb.Append(",");
            strb.Append(FLatitude.ToString());                                         //int
            strb.Append(",");
            strb.Append(FLongitude.ToString());                                        //int
            strb.Append(",");
            strb.Append(FAltitude.ToString());                                         //int is 24 bit
            strb.Append(",");
            strb.Append(FSpeed.ToString());                                            //ushort
            strb.Append(",");
            strb.Append(FDirection.ToString());                                        //ushort
            strb.Append(",");
            strb.Append(FOdometer.ToString());
            strb.Append(",");
            strb.Append(FHDOP.ToString());
            strb.Append(",");
            strb.Append(FSatellites.ToString());
            strb.Append(",");
            strb.Append(FIOStatus.ToString());
            strb.Append(",");
            strb.Append(FVehicleStatus.ToString());
            strb.Append(",");
            strb.Append(FAnalogInput1.ToString());
            strb.Append(",");
            strb.Append(FAnalogInput2.ToString());
            strb.Append(",");
            strb.Append(FRTCHour.ToString());
            strb.Append(",");
            strb.Append(FRTCMinute.ToString());
            strb.Append(",");
            strb.Append(FRTCSeconds.ToString());
            strb.Append(",");
            strb.Append(FRTCYear.ToString());
            strb.Append(",");
            strb.Append(FRTCMonth.ToString());
            strb.Append(",");
            strb.Append(FRTCDay.ToString());
            strb.Append(",");
            strb.Append(FSendingHour.ToString());
            strb.Append(",");
            strb.Append(FSendingMinute.ToString());
            strb.Append(",");
            strb.Append(FSendingSeconds.ToString());
            strb.Append(",");
            strb.Append(FSendingYear.ToString());
            strb.Append(",");
            strb.Append(FSendingMonth.ToString());
            strb.Append(",");
            strb.Append(FSendingDay.ToString());

            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionData对象</returns>
        public virtual SU1_PositionMsg DataToStruct()
        {
            // Builds a new result on each call; ModemID and MessageID are the only head fields
            // copied, and FDataLength is not.
            SU1_PositionMsg pos_info = new SU1_PositionMsg();
            pos_info.ModemID = this.FModemID;
            pos_info.MessageID = this.FMessageID;

            #region 时间转换

            // An invalid date, such as month 0 on a message whose time bytes were never filled,
            // makes the DateTime constructor throw ArgumentOutOfRangeException. The empty catch
            // swallows it, and GPSTime keeps the value pos_info started with.
            try
            {
                pos_info.GPSTime = new DateTime(FGPSYear + 2000, FGPSMonth, FGPSDay, FGPSHour, FGPSMinute, FGPSSeconds);
            }
            catch
            {
            }

            #endregion

            #region 转换坐标

            // Back to degrees: 2254321 × 0.00001 gives about 22.54321. Float keeps only about
            // seven significant digits, so the last decimals can differ.
            pos_info.Latitude = (float)FLatitude * 0.00001f;
            pos_info.Longitude = (float)FLongitude * 0.00001f;

            #endregion

            #region

            pos_info.Altitude = this.FAltitude;
            // Speed, direction and HDOP are all tenths, so 905 becomes 90.5.
            pos_info.Speed = (float)this.FSpeed * 0.1f;
            pos_info.Direction = (float)this.FDirection * 0.1f;
            // The (int) cast of the uint odometer turns values above Int32.MaxValue negative.
            pos_info.Odometer = (int)this.FOdometer;
            pos_info.HDOP = (float)this.FHDOP * 0.1f;
            pos_info.Satellites = this.FSatellites;
            // BitConverter uses host byte order. On a little-endian host, IO[0] is the low byte,
            // which the text parser and Import fill with the inputs, and IO[1] is the high byte
            // with the outputs; 259 splits into input 3 and output 1.
            byte[] IO = BitConverter.GetBytes(FIOStatus);
            pos_info.IOInput = (byte)IO[0];
            pos_info.IOOutput = (byte)IO[1];
            pos_info.VehicleStatus = this.FVehicleStatus;

            // Thousandths back to units: 12345 becomes 12.345.
            pos_info.AnalogInput1 = (float)this.FAnalogInput1 * 0.001f;
            pos_info.AnalogInput2 = (float)this.FAnalogInput2 * 0.001f;

            #endregion

            #region 时间1

            // Same handling as GPSTime: invalid RTC bytes, including ones the text path skipped,
            // leave RTCTime as initialised.
            try
            {
                pos_info.RTCTime = new DateTime(FRTCYear + 2000, FRTCMonth, FRTCDay, FRTCHour, FRTCMinute, FRTCSeconds);
            }
            catch
            {
            }

            #endregion

            #region 时间2

            try
            {
                // On a text-parsed message these bytes stay zero unless set earlier; month 0 then
                // makes the constructor throw, and the catch leaves SendingTime as initialised.
                pos_info.SendingTime = new DateTime(FSendingYear + 2000, FSendingMonth, FSendingDay, FSendingHour, FSendingMinute, FSendingSeconds);
            }
            catch
            {
            }

            #endregion

            #region 扩充位置信息

            // The base has no extension; each subclass overwrites this with its own BaseData after
            // calling the base.
            pos_info.ExtendPosData = null;

            #endregion

            return pos_info;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public virtual void Import(SU1_PositionMsg PosData)
        {
            // Inverse of DataToStruct. ModemID and MessageID are not copied, because
            // Get_PositionMsg receives them as arguments instead.
            this.FGPSHour = (byte)PosData.GPSTime.Hour;
            this.FGPSMinute = (byte)PosData.GPSTime.Minute;
            this.FGPSSeconds = (byte)PosData.GPSTime.Second;
            // The year is stored minus 2000 and truncated to a byte.
            this.FGPSYear = (byte)(PosData.GPSTime.Year - 2000);
            this.FGPSMonth = (byte)PosData.GPSTime.Month;
            this.FGPSDay = (byte)PosData.GPSTime.Day;

            // Scaled by 100000 and truncated toward zero, so a round trip can lose the last unit:
            // a product that lands at 2254320.9 becomes 2254320.
            this.FLatitude = (Int32)(PosData.Latitude * 100000f);
            this.FLongitude = (Int32)(PosData.Longitude * 100000f);
            this.FAltitude = PosData.Altitude;
            // Scaled values are truncated, so a speed of 10.06 gives 100 and loses the 0.06.
            this.FSpeed = (ushort)(PosData.Speed * 10f);
            this.FDirection = (ushort)(PosData.Direction * 10f);
            this.FOdometer = (uint)PosData.Odometer;
            this.FHDOP = (byte)(PosData.HDOP * 10f);
            this.FSatellites = PosData.Satellites;
            // Puts outputs in the high byte and inputs in the low byte, the same layout the text
            // parser builds: output 1 and input 3 give 259.
            this.FIOStatus = (ushort)((PosData.IOOutput << 8) + PosData.IOInput);
            this.FVehicleStatus = PosData.VehicleStatus;
            // Thousandths, truncated; values above 65.535 do not fit in the ushort.
            this.FAnalogInput1 = (ushort)(PosData.AnalogInput1 * 1000f);
            this.FAnalogInput2 = (ushort)(PosData.AnalogInput2 * 1000f);

            this.FRTCHour = (byte)PosData.RTCTime.Hour;
            this.FRTCMinute = (byte)PosData.RTCTime.Minute;
            this.FRTCSeconds = (byte)PosData.RTCTime.Second;
            this.FRTCYear = (byte)(PosData.RTCTime.Year - 2000);
            this.FRTCMonth = (byte)PosData.RTCTime.Month;
            this.FRTCDay = (byte)PosData.RTCTime.Day;

            // The sending time is the local clock at the moment Import runs, not a value from
            // PosData; each component reads DateTime.Now separately.
            this.FSendingHour = (byte)DateTime.Now.Hour;
            this.FSendingMinute = (byte)DateTime.Now.Minute;
            this.FSendingSeconds = (byte)DateTime.Now.Second;
            this.FSendingYear = (byte)(DateTime.Now.Year - 2000);
            this.FSendingMonth = (byte)DateTime.Now.Month;
            this.FSendingDay = (byte)DateTime.Now.Day;
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public virtual Byte[] GetBinary()
        {
            // Writes only the 46-byte body, without the head. The field order must match the
            // TCP/UDP branch of paser, so a change to either side must be mirrored in the other.
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            // Single bytes go out through BinaryWriter.Write(byte), one byte each and unscaled.
            bw.Write(FGPSHour);
            bw.Write(FGPSMinute);
            bw.Write(FGPSSeconds);
            bw.Write(FGPSYear);
            bw.Write(FGPSMonth);
            bw.Write(FGPSDay);

            // Multi-byte fields go through the TByteArray helpers that pair with the
            // ConvertSequela readers in paser, not through BinaryWriter's own integer overloads,
            // which write little-endian.
            bw.Write(TByteArray.GetBytesSequela(FLatitude));
            bw.Write(TByteArray.GetBytesSequela(FLongitude));
            // Altitude uses the 24-bit helper, giving the three bytes that paser reads back.
            bw.Write(TByteArray.GetBytes24byteSequeal(FAltitude));

            bw.Write(TByteArray.GetBytesSequela((UInt16)this.FSpeed));
            bw.Write(TByteArray.GetBytesSequela((UInt16)this.FDirection));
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

            // ToArray copies the stream's whole contents whatever its position, so no rewind is
            // needed.
            return ms.ToArray();
        }

        /// <summary>
        /// 构造所有的PositionMsg数据流
        /// </summary>
        /// <param name="TransactionID">消息流水ID</param>
        /// <param name="FModemID">通讯终端ID</param>
        /// <param name="FMessageID">消息ID</param>
        /// <returns>PositionMsg数据流</returns>
        public virtual Byte[] Get_PositionMsg(UInt16 TransactionID, UInt64 FModemID, EMessageID FMessageID)
        {
            // Frames the body as a 2-byte transaction ID, two fixed bytes 0 and 2, an 8-byte modem
            // ID, a 2-byte message ID and a 2-byte length, then the body. That 16-byte prefix is
            // four bytes longer than PositionHeadSize.
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            // GetBinary is virtual, so a subclass contributes its extension bytes and the length
            // grows with them: 46 body bytes plus a 12-byte extension gives 58.
            byte[] data = GetBinary();
            // The local FDataLength, like the parameters FModemID and FMessageID, hides the field
            // of the same name; no instance field is read or changed here.
            UInt16 FDataLength = (UInt16)data.Length;

            bw.Write(TByteArray.GetBytesSequela(TransactionID));
            bw.Write((byte)0);
            bw.Write((byte)2);
            bw.Write(TByteArray.GetBytesSequela(FModemID));
            // The message ID is the enum's hash code cut to 16 bits; for an int-based enum that
            // hash is its numeric value.
            bw.Write(TByteArray.GetBytesSequela((UInt16)FMessageID.GetHashCode()));
            bw.Write(TByteArray.GetBytesSequela(FDataLength));
            bw.Write(data);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// 常规上传包
    /// </summary>
    public class TU1_PositionMsg_MsgPos : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Report-extra extension for regular position reports; after paser it is always non-null,
        /// because a default one is built when the body is short.
        /// </summary>
        private TU1_ExtendPosData_ReportExtra BaseData;
        public TU1_PositionMsg_MsgPos()
            : base()
        {

        }

        /// <summary>
        /// The base constructor runs first, then paser; paser is virtual, so this override runs and
        /// builds BaseData after the base fields are read.
        /// </summary>
        public TU1_PositionMsg_MsgPos(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            // The base parse must come first, because it sets FDataLength, which sizes the
            // extension below.
            base.paser(msginfo, ref bodyData);
            // The extension length is the data length minus the 46-byte body, so a data length of
            // 58 leaves 12 bytes. On the text path FDataLength is never set, so it keeps its
            // earlier value.
            int extDataLen = this.FDataLength - PositionBodySize;
            // The extension is parsed from bodyData only when bodyData.Length is at least
            // extDataLen.
            if (bodyData.Length >= extDataLen)
            {
                BaseData = new TU1_ExtendPosData_ReportExtra(msginfo, bodyData, extDataLen);
            }
            else
            {
                // Unlike every other subclass in this file, this fallback keeps BaseData non-null.
                // Its values come from an empty SU1_ExtPositionMsg_ReportExtra.
                BaseData = new TU1_ExtendPosData_ReportExtra(new SU1_ExtPositionMsg_ReportExtra());
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            // The extension fields follow the 33 base fields after one more comma; with no
            // extension, the string ends at the sending day.
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionData对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            // The base leaves ExtendPosData null; this attaches BaseData so that readers of the
            // struct get the report-extra data.
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // The cast throws InvalidCastException if PosData carries a different extension
                // type; a null extension leaves the current BaseData in place.
                this.BaseData = (TU1_ExtendPosData_ReportExtra)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            // Base body first, then the extension bytes, in the order the parser reads them.
            bw.Write(base.GetBinary());

            // BaseData is used without a check, so an instance made with the parameterless
            // constructor must get a non-null extension through Import before this is called, or
            // it throws NullReferenceException.
            bw.Write(this.BaseData.GetBinary());

            return ms.ToArray();
        }
    }

    /// <summary>
    /// 电子围栏上传包
    /// </summary>
    public class TU1_PositionMsg_Geofence : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Geofence extension; it stays null when bodyData is shorter than the declared extension
        /// length, and DataToString and GetBinary both allow for that.
        /// </summary>
        private TU1_ExtendPosData_GeoFence BaseData;

        public TU1_PositionMsg_Geofence()
            : base()
        {

        }

        public TU1_PositionMsg_Geofence(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // The base constructor has already set the GPS message type before this virtual parse
            // runs.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            // Base first, so that FDataLength is known before the extension length is computed.
            base.paser(msginfo, ref bodyData);
            int extDataLen = this.FDataLength - PositionBodySize;
            // There is no fallback here: when bodyData is shorter than extDataLen, BaseData stays
            // null.
            if (bodyData.Length >= extDataLen)
            {
                BaseData = new TU1_ExtendPosData_GeoFence(msginfo, bodyData, extDataLen);
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionData对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // The cast throws InvalidCastException for a different extension type; a null
                // extension leaves BaseData unchanged.
                this.BaseData = (TU1_ExtendPosData_GeoFence)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            bw.Write(base.GetBinary());

            // The extension bytes, when present, follow the 46-byte body.
            if (this.BaseData != null)
            {
                bw.Write(this.BaseData.GetBinary());
            }

            return ms.ToArray();
        }
    }

    /// <summary>
    /// RFID上报包
    /// </summary>
    public class TU1_PositionMsg_RFID : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// RFID extension; null when bodyData is shorter than the declared extension.
        /// </summary>
        private TU1_ExtendPosData_RFID BaseData;

        public TU1_PositionMsg_RFID()
            : base()
        {

        }

        public TU1_PositionMsg_RFID(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            int extDataLen = this.FDataLength - PositionBodySize;
            if (bodyData.Length >= extDataLen)
            {
                // RFIDDecorder is static, so the value set on the class at parse time decides how
                // this extension decodes, and one change affects every RFID message parsed after
                // it.
                BaseData = new TU1_ExtendPosData_RFID(msginfo, bodyData, extDataLen, RFIDDecorder);
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionMsg数据段对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                this.BaseData = (TU1_ExtendPosData_RFID)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            bw.Write(base.GetBinary());

            // Used without a check, as in every subclass except the geofence one: paser or Import
            // must have set BaseData first, or this throws NullReferenceException.
            bw.Write(this.BaseData.GetBinary());

            return ms.ToArray();
        }

        /// <summary>
        /// RFID解析后是否组合在一起
        /// </summary>
        public static ERFIDDecorder RFIDDecorder = ERFIDDecorder.Original;

    }

    /// <summary>
    /// IButton类型
    /// </summary>
    public class TU1_PositionMsg_IButton : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// IButton extension, with the same sizing and null rules as the RFID one.
        /// </summary>
        private TU1_ExtendPosData_IButton BaseData;

        public TU1_PositionMsg_IButton()
            : base()
        {

        }

        public TU1_PositionMsg_IButton(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            int extDataLen = this.FDataLength - PositionBodySize;
            if (bodyData.Length >= extDataLen)
            {
                // Built only when bodyData holds at least extDataLen bytes; otherwise BaseData
                // stays null and DataToString leaves the extension out.
                BaseData = new TU1_ExtendPosData_IButton(msginfo, bodyData, extDataLen);
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionMsg数据段对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                this.BaseData = (TU1_ExtendPosData_IButton)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            bw.Write(base.GetBinary());

            // Needs a non-null BaseData, set by a successful parse or by Import.
            bw.Write(this.BaseData.GetBinary());

            return ms.ToArray();
        }
    }

    /// <summary>
    /// 解析快跑器FUEL类型包
    /// </summary>
    public class TU1_PositionMsg_FUEL : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Fuel extension, parsed from the bytes past the 46-byte body.
        /// </summary>
        private TU1_ExtendPosData_FUEL BaseData;

        public TU1_PositionMsg_FUEL()
            : base()
        {

        }

        public TU1_PositionMsg_FUEL(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            int extDataLen = this.FDataLength - PositionBodySize;
            if (bodyData.Length >= extDataLen)
            {
                // Built only when bodyData is long enough; otherwise BaseData stays null.
                BaseData = new TU1_ExtendPosData_FUEL(msginfo, bodyData, extDataLen);
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionData对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                this.BaseData = (TU1_ExtendPosData_FUEL)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            bw.Write(base.GetBinary());

            // Throws NullReferenceException when BaseData is null, for example after a body too
            // short for its extension.
            bw.Write(this.BaseData.GetBinary());

            return ms.ToArray();
        }
    }

    /// <summary>
    /// 条纹码类型
    /// </summary>
    public class TU1_PositionMsg_BarCode : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Bar-code extension, following the same parse, merge and write pattern as its sibling
        /// classes.
        /// </summary>
        private TU1_ExtendPosData_BarCode BaseData;

        public TU1_PositionMsg_BarCode()
            : base()
        {

        }

        public TU1_PositionMsg_BarCode(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            int extDataLen = this.FDataLength - PositionBodySize;
            if (bodyData.Length >= extDataLen)
            {
                // The extension length is FDataLength minus 46, so the base parse above must
                // already have set FDataLength.
                BaseData = new TU1_ExtendPosData_BarCode(msginfo, bodyData, extDataLen);
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionMsg数据段对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                this.BaseData = (TU1_ExtendPosData_BarCode)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            bw.Write(base.GetBinary());

            // Needs a non-null BaseData, as in the other unguarded subclasses.
            bw.Write(this.BaseData.GetBinary());

            return ms.ToArray();
        }
    }

    /// <summary>
    /// 电瓶报警模式
    /// </summary>
    public class TU1_PositionMsg_EngineAlert : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Engine-alert extension, handled with the same parse, merge and write pattern.
        /// </summary>
        private TU1_ExtendPosData_EngineAlert BaseData;

        public TU1_PositionMsg_EngineAlert()
            : base()
        {

        }

        public TU1_PositionMsg_EngineAlert(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            int extDataLen = this.FDataLength - PositionBodySize;
            if (bodyData.Length >= extDataLen)
            {
                // Built only when bodyData holds at least extDataLen bytes; otherwise BaseData
                // remains null.
                BaseData = new TU1_ExtendPosData_EngineAlert(msginfo, bodyData, extDataLen);
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionMsg数据段对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                this.BaseData = (TU1_ExtendPosData_EngineAlert)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            bw.Write(base.GetBinary());

            // Throws NullReferenceException if BaseData was never set by parsing or Import.
            bw.Write(this.BaseData.GetBinary());

            return ms.ToArray();
        }
    }

    /// <summary>
    /// 超速报警模式
    /// </summary>
    public class TU1_PositionMsg_SpeedAlert : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Speed-alert extension, following the same pattern as its sibling classes.
        /// </summary>
        private TU1_ExtendPosData_SpeedAlert BaseData;

        public TU1_PositionMsg_SpeedAlert()
            : base()
        {

        }

        public TU1_PositionMsg_SpeedAlert(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            // Base first, so that FDataLength is set before the extension length is derived from
            // it.
            base.paser(msginfo, ref bodyData);
            int extDataLen = this.FDataLength - PositionBodySize;
            if (bodyData.Length >= extDataLen)
            {
                // A data length of 58 gives 12 extension bytes; with a shorter bodyData, BaseData
                // stays null.
                BaseData = new TU1_ExtendPosData_SpeedAlert(msginfo, bodyData, extDataLen);
            }
        }

        /// <summary>
        /// 消息转换成逗号分隔的字符
        /// </summary>
        /// <returns>消息字符串</returns>
        public override string DataToString()
        {
            StringBuilder strb = new StringBuilder(256);
            strb.Append(base.DataToString());
            if (BaseData != null)
            {
                strb.Append(",");
                strb.Append(BaseData.DataToString());
            }
            return strb.ToString();
        }

        /// <summary>
        /// 通过消息转换成结构体
        /// </summary>
        /// <returns>PositionMsg数据段对象</returns>
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg basePosData = base.DataToStruct();
            basePosData.ExtendPosData = this.BaseData;
            return basePosData;
        }

        /// <summary>
        /// 将位置信息导入
        /// </summary>
        /// <param name="PosData">结构体SU1_PositionMsg </param>
        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                this.BaseData = (TU1_ExtendPosData_SpeedAlert)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// 将PositionData的位置信息 转换成 字节流
        /// </summary>

        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new System.IO.BinaryWriter(ms);

            bw.Write(base.GetBinary());

            // Needs a non-null BaseData; unlike the geofence class, there is no null check before
            // writing.
            bw.Write(this.BaseData.GetBinary());

            return ms.ToArray();
        }
    }
}
