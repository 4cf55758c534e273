/*
 * Parses, formats and re-encodes the shared body of an A1 position message, and picks the subclass
 * for each message ID. paser fills private raw fields either from a binary tcp/udp body or from
 * comma-separated UTF-16 text for sms and console. DataToStruct scales those raw integers into an
 * SA1_PositionMsg and Import does the reverse. GetBinary writes the 46-byte body in parse order,
 * and Get_PositionMsg wraps that body in a header. Subclasses extend paser, DataToStruct, Import,
 * DataToString and GetBinary by calling the base first and then adding their own block, and may
 * enlarge GetBodyLength.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// A1 Position內容(GPS 消息)
    /// </summary>
    public abstract class TA1_PositionMsg_GPS : TA1_PositionMsg
    {
        /// <summary>
        /// Raw GPS fix time as received. The year is an offset from 2000 held in one byte, and the
        /// order hour, minute, seconds, year, month, day is also the wire order and the string
        /// order.
        /// </summary>
        private Byte FGPSHour;
        private Byte FGPSMinute;
        private Byte FGPSSeconds;
        private Byte FGPSYear;
        private Byte FGPSMonth;
        private Byte FGPSDay;
             
        /// <summary>
        /// Raw scaled integers: latitude and longitude are in units of 0.00001, and speed,
        /// direction and HDOP are in tenths, as DataToStruct and Import convert them.
        /// </summary>
        private Int32 FLatitude;
        private Int32 FLongitude;
        private Int32 FAltitude;
        private UInt16 FSpeed;
        private UInt16 FDirection;
        private UInt32 FOdometer;
        private Byte FHDOP;
        private Byte FSatellites;

        /// <summary>
        /// The low byte holds the input bits and the high byte the output bits, as Import builds it
        /// and DataToStruct splits it.
        /// </summary>
        private UInt16 FIOStatus;

        private Byte FVehicleStatus;
        /// <summary>
        /// Analog inputs are in thousandths, so 12500 means 12.5.
        /// </summary>
        private UInt16 FAnalogInput1;
        private UInt16 FAnalogInput2;
        
        private Byte FRTCHour;
        private Byte FRTCMinute;
        private Byte FRTCSeconds;
        private Byte FRTCYear;
        private Byte FRTCMonth;
        private Byte FRTCDay;

        /// <summary>
        /// Sending time. The binary path and Import fill it; the text path leaves it unchanged.
        /// </summary>
        private Byte FSendingHour;
        private Byte FSendingMinute;
        private Byte FSendingSeconds;
        private Byte FSendingYear;
        private Byte FSendingMonth;
        private Byte FSendingDay;      
               
        /// <summary>
        /// get the struct bodyData size
        /// </summary>
        public Int32 PositionBodySize
        {
            // This is virtual through GetBodyLength, so subclasses with extensions report the
            // combined size. Subclasses use it to work out how many declared bytes remain after
            // the base body.
            get { return GetBodyLength(); }
        }
                
        public TA1_PositionMsg_GPS()
        {
            // The parsing constructors of the subclasses shown call this implicitly, so they are
            // tagged GPSMsg as well.
            base.FPosMsgType = EPositionMsg_MsgType.GPSMsg;
        }

        protected virtual Int32 GetBodyLength()
        {
            // 46 is the byte count of the body fields GetBinary writes, if altitude takes 3 bytes
            // and the rest take their type widths: 6 GPS time + 4 + 4 + 3 + 2 + 2 + 4 + 1 + 1 + 2
            // + 1 + 2 + 2 + 6 RTC + 6 sending.
            return 46;// das struct size is 46
        }

        /// <summary>
        /// get the message
        /// </summary>
        /// <param name="MessageID"></param>
        /// <returns></returns>
        public static TA1_PositionMsg_GPS GetInstance(EMessageID MessageID)
        {
            // Several IDs share one class, and any ID not listed falls to TA1_PositionMsg_MsgPos.
            // The instances come from parameterless constructors, so nothing is parsed here; the
            // caller fills them, for example through Import.
            switch (MessageID)
            {
                case EMessageID.RFID:
                    return new TA1_PositionMsg_RFID();

                case EMessageID.BarcodeReport:
                    return new TA1_PositionMsg_BarCode();

                case EMessageID.EngineAlert:
                    return new TA1_PositionMsg_EngineAlert();
                case EMessageID.HighSpeedAlert:
                case EMessageID.HighSpeedReport:
                    return new TA1_PositionMsg_SpeedAlert();
                case EMessageID.MainPowerLowAlert:
				case EMessageID.MainPowerFailureAlert:
                case EMessageID.BatteryPowerLowAlert:
                case EMessageID.BatteryPowerFailureAlret:
				case EMessageID.MainPowerRestoredAlert:
                    return new TA1_PositionMsg_PowerAlert();

                case EMessageID.ImpactDetectionAlert:
                case EMessageID.PreImpactDataAlert:
                case EMessageID.PostImpactDataAlert:
                    return new TA1_PositionMsg_ImpactDetectedAlert();
                case EMessageID.IdleAlert:
                case EMessageID.IdleAlertReport:
                    return new TA1_PositionMsg_Idle();

                case EMessageID.GeoFenceEntryAlert:
                case EMessageID.GeoFenceExitAlert:
                    return new TA1_PositionMsg_Geofence();

                case EMessageID.Fuel:
                    return new TA1_PositionMsg_FUEL();
                
                case EMessageID.CanBox:
                    return new TA1_PositionMsg_CanBox();

                default:
                    return new TA1_PositionMsg_MsgPos();
            }
        }

        public static Int32 PositionHeadSize
        {
            get
            {
                
                // Sums to 12 bytes. paser below does not read ModemType or MessageRev and starts
                // at ModemID.
                return 1 // ModemType
                     + 8 // ModemID 
                     + 2 // MessageID 
                     + 1;// MessageRev 
            }
        }

        protected virtual void paser(TA1_MsgInfo msginfo, ref Byte[] bodyData)
        {
            // MsgInfo is kept on the instance, and its ConnectionType picks the binary path or the
            // text path below.
            this.MsgInfo = msginfo;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // Fields are read in a fixed sequence, and GetBinary writes the body fields
                    // from FGPSHour onward in the same sequence. ModemID, MessageID and DataLength
                    // come before the body and GetBinary does not write them. Any reordering must
                    // change both methods together.
                    FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
                    FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);
                    // FDataLength is the declared body length. Subclasses compare it with
                    // PositionBodySize to size their extension block.
                    FDataLength = TByteArray.UInt16ConvertSequela(ref bodyData);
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
                    // Text path: the whole body is decoded as UTF-16 (Encoding.Unicode) and split
                    // on commas. Malformed numbers raise the exceptions of the Parse calls, and
                    // nothing here catches them.
                    string SMSTxt = Encoding.Unicode.GetString(bodyData);
                    List<string> FieldArray = TByteArray.divideSring(SMSTxt, ",");
                    // Fewer than 14 fields leaves every field at its previous value, and no error
                    // is raised. The odometer at index 14 is read only when a 15th field is
                    // present.
                    if (FieldArray.Count >= 14)
                    {
                        FModemID = UInt64.Parse(FieldArray[0]);
                        // The time field is used only when it has 14 characters: a four-digit
                        // year, then two digits each for month, day, hour, minute and second. The
                        // year is stored minus 2000.
                        if (FieldArray[1].Length == 14)
                        {
                            FGPSYear = (Byte)(Int32.Parse(FieldArray[1].Substring(0, 4)) - 2000);
                            FGPSMonth = Byte.Parse(FieldArray[1].Substring(4, 2));
                            FGPSDay = Byte.Parse(FieldArray[1].Substring(6, 2));
                            FGPSHour = Byte.Parse(FieldArray[1].Substring(8, 2));
                            FGPSMinute = Byte.Parse(FieldArray[1].Substring(10, 2));
                            FGPSSeconds = Byte.Parse(FieldArray[1].Substring(12, 2));                            
                        }
                        // Longitude comes before latitude in the text. Both are scaled by 100000
                        // and truncated, so 121.5 becomes 12150000.
                        FLongitude = (Int32)(Double.Parse(FieldArray[2]) * 100000);
                        FLatitude = (Int32)(Double.Parse(FieldArray[3]) * 100000);
                        // Scaled by 10000/3600 and rounded by Convert.ToUInt16, so 36 becomes 100,
                        // which DataToStruct reports as 10.0.
                        FSpeed = Convert.ToUInt16(Single.Parse(FieldArray[4]) * 10000 / 3600);
                        // Stored in tenths and truncated, so 123.4 becomes 1234.
                        FDirection = (UInt16)(Single.Parse(FieldArray[5]) * 10);
                        FAltitude = Int32.Parse(FieldArray[6]);
                        FSatellites = Byte.Parse(FieldArray[7]);
                        FMessageID = UInt16.Parse(FieldArray[8]);
                        // Field 10 becomes the high byte and field 9 the low byte, so 9 = 3 and 10
                        // = 1 give 259.
                        FIOStatus = (UInt16)((UInt16.Parse(FieldArray[10]) << 8) + UInt16.Parse(FieldArray[9]));
                        // Stored in thousandths and truncated, so 12.5 becomes 12500.
                        FAnalogInput1 =(UInt16)(Double.Parse(FieldArray[11]) * 1000);
                        FAnalogInput2 = (UInt16)(Double.Parse(FieldArray[12]) * 1000);
                        // The RTC time follows the same 14-character rule as the GPS time. This
                        // path never sets HDOP, vehicle status or the sending time.
                        if (FieldArray[13].Length == 14)
                        {
                            FRTCYear = (Byte)(Int32.Parse(FieldArray[13].Substring(0, 4)) - 2000);
                            FRTCMonth = Byte.Parse(FieldArray[13].Substring(4, 2));
                            FRTCDay = Byte.Parse(FieldArray[13].Substring(6, 2));
                            FRTCHour = Byte.Parse(FieldArray[13].Substring(8, 2));
                            FRTCMinute = Byte.Parse(FieldArray[13].Substring(10, 2));
                            FRTCSeconds = Byte.Parse(FieldArray[13].Substring(12, 2));    
                        }
                        if (FieldArray.Count > 14)
                        {
                            FOdometer = UInt32.Parse(FieldArray[14]);
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Joins raw, unscaled values with commas in parse order. The string starts with ModemID,
        /// MessageID and DataLength and ends with FSendingDay, with no trailing comma. Subclasses
        /// add a comma and their own block after it.
        /// </summary>
        public override string DataToString()
        {            
            StringBuilder St = new StringBuilder(256);
            
            St.Append(FModemID.ToString());
            St.Append(",");
            
            St.Append(FMessageID.ToString());
            St.Append(",");
            
            St.Append(FDataLength.ToString());
            St.Append(",");
            
            St.Append(FGPSHour.ToString());
            St.Append(",");
            
            St.Append(FGPSMinute.ToString());
            St.Append(",");

            St.Append(FGPSSeconds.ToString());
            St.Append(",");

            St.Append(FGPSYear.ToString());
            St.Append(",");

            St.Append(FGPSMonth.ToString());
            St.Append(",");

            St.Append(FGPSDay.ToString());
            St.Append(",");

            St.Append(FLatitude.ToString());
            St.Append(",");

            St.Append(FLongitude.ToString());
            St.Append(",");

            St.Append(FAltitude.ToString());
            St.Append(",");

            St.Append(FSpeed.ToString());
            St.Append(",");

            St.Append(FDirection.ToString());
            St.Append(",");

            St.Append(FOdometer.ToString());
            St.Append(",");

            St.Append(FHDOP.ToString());
            St.Append(",");

            St.Append(FSatellites.ToString());
            St.Append(",");

            St.Append(FIOStatus.ToString());
            St.Append(",");
            St.Append(FVehicleStatus.ToString());
            St.Append(",");

            St.Append(FAnalogInput1.ToString());
            St.Append(",");
            St.Append(FAnalogInput2.ToString());
            St.Append(",");

            St.Append(FRTCHour.ToString());
            St.Append(",");
            St.Append(FRTCMinute.ToString());
            St.Append(",");
            St.Append(FRTCSeconds.ToString());
            St.Append(",");
            St.Append(FRTCYear.ToString());
            St.Append(",");
            St.Append(FRTCMonth.ToString());
            St.Append(",");
            St.Append(FRTCDay.ToString());
            St.Append(",");

            St.Append(FSendingHour.ToString());
            St.Append(",");
            St.Append(FSendingMinute.ToString());
            St.Append(",");
            St.Append(FSendingSeconds.ToString());
            St.Append(",");
            St.Append(FSendingYear.ToString());
            St.Append(",");
            St.Append(FSendingMonth.ToString());
            St.Append(",");
            St.Append(FSendingDay.ToString());

            return St.ToString();
        }

        public virtual SA1_PositionMsg DataToStruct()
        {            
            // Builds the struct from the raw fields. ExtendPosData is left null here, for
            // subclasses to set after calling the base.
            SA1_PositionMsg temp;
            temp = new SA1_PositionMsg();
            temp.ModemID = FModemID;
            temp.MessageID = FMessageID;
            // An impossible date, such as month 0, makes the DateTime constructor throw
            // ArgumentOutOfRangeException. The empty catch then leaves GPSTime as the new struct
            // had it; the RTC and sending times below work the same way.
            try
            {
                temp.GPSTime = new DateTime(FGPSYear + 2000, FGPSMonth, FGPSDay, FGPSHour, FGPSMinute, FGPSSeconds);
            }
            catch{}
                       
            // 2515000 * 0.00001 gives about 25.15; the float multiply can differ in the last
            // digits.
            temp.Latitude = (Single)(FLatitude * 0.00001f);
            temp.Longitude = (Single)(FLongitude * 0.00001f);
            temp.Altitude = FAltitude;
            temp.Speed = (Single)(FSpeed * 0.1f);
            temp.Direction = (Single)(FDirection * 0.1f);
            temp.Odometer = (Int32)FOdometer;
            temp.HDOP = (Single)(FHDOP * 0.1f);
            temp.Satellites = FSatellites;
            // On a little-endian platform index 0 is the low byte, so 259 gives IOInput 3 and
            // IOOutput 1. This matches how Import and the text path combine the two.
            Byte[] BytIOStatus = BitConverter.GetBytes(FIOStatus);
            temp.IOInput = BytIOStatus[0];
            temp.IOOutput = BytIOStatus[1];
            temp.VehicleStatus = FVehicleStatus;
            temp.AnalogInput1 = (Single)(FAnalogInput1 * 0.001f);
            temp.AnalogInput2 = (Single)(FAnalogInput2 * 0.001f);            
            try
            {
                temp.RTCTime = new DateTime(FRTCYear + 2000, FRTCMonth, FRTCDay, FRTCHour, FRTCMinute, FRTCSeconds);
            }
            catch { }
            try
            {
                temp.SendingTime = new DateTime(FSendingYear + 2000, FSendingMonth, FSendingDay, FSendingHour, FSendingMinute, FSendingSeconds);
            }
            catch { }
            temp.ExtendPosData = null;
            return temp;
        }
        
        public virtual void Import(SA1_PositionMsg PosData)
        {
            // This is the inverse of DataToStruct for the body fields. ModemID and MessageID are
            // not taken from the struct; Get_PositionMsg receives them as parameters instead.
            FGPSHour = (Byte)PosData.GPSTime.Hour;
            FGPSMinute = (Byte)PosData.GPSTime.Minute;
            FGPSSeconds = (Byte)PosData.GPSTime.Second;
            // The year is stored as an offset from 2000 in one byte, as paser and DataToStruct
            // expect.
            FGPSYear = (Byte)(PosData.GPSTime.Year - 2000);
            FGPSMonth = (Byte)PosData.GPSTime.Month;
            FGPSDay = (Byte)PosData.GPSTime.Day;
            FLatitude = (Int32)(PosData.Latitude * 100000);
            FLongitude = (Int32)(PosData.Longitude * 100000);
            FAltitude = PosData.Altitude;
            // Casts truncate, so a speed of 10.05 gives 100, while the text path rounds through
            // Convert.ToUInt16.
            FSpeed = (UInt16)(PosData.Speed * 10);
            FDirection = (UInt16)(PosData.Direction * 10);
            FOdometer = (UInt32)(PosData.Odometer);
            FHDOP = (Byte)(PosData.HDOP * 10);
            FSatellites = PosData.Satellites;
            // Output bits go to the high byte and input bits to the low byte, the layout that
            // DataToStruct splits again.
            FIOStatus = (UInt16)( (PosData.IOOutput << 8) + PosData.IOInput );
            FVehicleStatus = PosData.VehicleStatus;
            FAnalogInput1 = (UInt16)(PosData.AnalogInput1 * 1000);
            FAnalogInput2 = (UInt16)(PosData.AnalogInput2 * 1000);
            FRTCHour = (Byte)PosData.RTCTime.Hour;
            FRTCMinute = (Byte)PosData.RTCTime.Minute;
            FRTCSeconds = (Byte)PosData.RTCTime.Second;
            FRTCYear = (Byte)(PosData.RTCTime.Year - 2000);
            FRTCMonth = (Byte)PosData.RTCTime.Month;
            FRTCDay = (Byte)PosData.RTCTime.Day;
            FSendingHour = (Byte)PosData.SendingTime.Hour;
            FSendingMinute = (Byte)PosData.SendingTime.Minute;
            FSendingSeconds = (Byte)PosData.SendingTime.Second;
            FSendingYear = (Byte)(PosData.SendingTime.Year - 2000);
            FSendingMonth = (Byte)PosData.SendingTime.Month;
            FSendingDay = (Byte)PosData.SendingTime.Day;
        }

        /// <summary>
        /// bodyData
        /// </summary>
        /// <returns></returns>
        public virtual Byte[] GetBinary()
        {
            // Only the body is written, not ModemID, MessageID or the length. Subclasses append
            // their extension after this output.
            MemoryStream _MemoryStream = new MemoryStream();
            BinaryWriter _BinaryWriter = new BinaryWriter(_MemoryStream);
            _BinaryWriter.Write(FGPSHour);
            _BinaryWriter.Write(FGPSMinute);
            _BinaryWriter.Write(FGPSSeconds);
            _BinaryWriter.Write(FGPSYear);
            _BinaryWriter.Write(FGPSMonth);
            _BinaryWriter.Write(FGPSDay);            
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FLatitude));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FLongitude));
            _BinaryWriter.Write(TByteArray.GetBytes24byteSequeal(FAltitude));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FSpeed));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FDirection));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FOdometer));
            _BinaryWriter.Write(FHDOP);
            _BinaryWriter.Write(FSatellites);
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FIOStatus));
            _BinaryWriter.Write(FVehicleStatus);
            // These two are written with GetBytesSequela, like the other multi-byte fields.
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FAnalogInput1));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FAnalogInput2));
            _BinaryWriter.Write(FRTCHour);
            _BinaryWriter.Write(FRTCMinute);
            _BinaryWriter.Write(FRTCSeconds);
            _BinaryWriter.Write(FRTCYear);
            _BinaryWriter.Write(FRTCMonth);
            _BinaryWriter.Write(FRTCDay);
            _BinaryWriter.Write(FSendingHour);
            _BinaryWriter.Write(FSendingMinute);
            _BinaryWriter.Write(FSendingSeconds);
            _BinaryWriter.Write(FSendingYear);
            _BinaryWriter.Write(FSendingMonth);
            _BinaryWriter.Write(FSendingDay);
            return _MemoryStream.ToArray();
        }

        /// <summary>
        /// 获得当前消息体byte[]
        /// </summary>
        public virtual Byte[] Get_PositionMsg(UInt16 TransactionID,UInt64 FModemID, EMessageID FMessageID)
        {
            // The parameters FModemID and FMessageID hide the inherited fields, so the header uses
            // the values passed in, not the parsed ones. Layout: TransactionID, device type 0,
            // direction 2, modem ID, message ID, body length, then the body from GetBinary.
            MemoryStream _MemoryStream = new MemoryStream();
            BinaryWriter _BinaryWriter = new BinaryWriter(_MemoryStream);
            Byte[] _bodyData = GetBinary();
            // The length covers only the body and must fit in UInt16. A plain 46-byte body gives
            // 46, and a body with 10 extension bytes gives 56.
            UInt16 _wDataLength = (UInt16)_bodyData.Length;

            _BinaryWriter.Write(TByteArray.GetBytesSequela(TransactionID));
            //Device.Type
            _BinaryWriter.Write((Byte)0);
            //Direction： 
            _BinaryWriter.Write((Byte)2);
            //Modem.ID
            _BinaryWriter.Write(TByteArray.GetBytesSequela(FModemID));
            //端末設定消息ID
            _BinaryWriter.Write(TByteArray.GetBytesSequela((UInt16)FMessageID.GetHashCode()));
            //Length
            _BinaryWriter.Write(TByteArray.GetBytesSequela(_wDataLength));
            _BinaryWriter.Write(_bodyData);

            return _MemoryStream.ToArray();
        }
    }
}
