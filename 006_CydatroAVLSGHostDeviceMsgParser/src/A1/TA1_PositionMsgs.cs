/*
 * Defines the position messages that carry an extra block after the GPS fields, plus heartbeat and
 * camera image messages. Each extended subclass lets the GPS base parse its part of the body
 * first. It then hands the remaining bytes and their length, FDataLength minus PositionBodySize,
 * to the matching TA1_ExtendPosData subclass. Text, struct and binary output are the base output
 * followed by the block when one exists. The heartbeat message reads and writes six clock bytes
 * and can build a whole outgoing frame; the CCD message checks and copies one image package, and
 * the complete message wraps an image gathered in a MemoryStream.
 */
using System;
using System.Linq;
using System.Text;
using System.Data;
using System.IO;
using System.Net.Sockets;
using Cydatro.AVLS.GHost.Utility;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// This class and the six after it follow one pattern and differ only in the extended block
    /// type they hold.
    /// </summary>
    public class TA1_PositionMsg_BarCode : TA1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until paser finds enough bytes or Import supplies a block; text and binary output
        /// skip it when null, and DataToStruct passes null on.
        /// </summary>
        private TA1_ExtendPosData_BarCode BaseData;

        /// <summary>
        /// Assigns nothing itself, so BaseData stays null until Import supplies a block.
        /// </summary>
        public TA1_PositionMsg_BarCode(){}

        public TA1_PositionMsg_BarCode(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            // paser is virtual, so this call runs the override below, which parses the GPS part
            // before the block.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // base.paser takes bodyData by ref, so the check and the block parser see the array as
            // base.paser left it. If FDataLength were 42 and PositionBodySize 40, the block length
            // would be 2, and the block is built only when at least 2 bytes remain; otherwise
            // BaseData stays as it was.
            int cancatDataLength = FDataLength - PositionBodySize;
            if (bodyData.Length >= cancatDataLength)
            {
                BaseData = new TA1_ExtendPosData_BarCode(msginfo, bodyData, cancatDataLength);
            }
        }


        public override string DataToString()
        {
            StringBuilder ret = new StringBuilder(256);
            ret.Append(base.DataToString());

            if (BaseData != null)
            {
                // One comma joins the GPS text and the block text into a single comma-separated
                // line.
                ret.Append(",");
                ret.Append(BaseData.DataToString());
            }
            return ret.ToString();
        }

        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg ret = base.DataToStruct();
            // The struct gets this same block object, not a copy, and gets null when there is no
            // block.
            ret.ExtendPosData = BaseData;
            return ret;
        }

        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // The cast throws InvalidCastException when PosData holds another kind of block,
                // e.g. an RFID block; a null ExtendPosData keeps the current BaseData.
                BaseData = (TA1_ExtendPosData_BarCode)PosData.ExtendPosData;
            }

        }

        /// <summary>
        /// When no barcode block was parsed or imported, only the position bytes are written. The
        /// extended bytes follow the position bytes directly, with no length prefix.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            // Position bytes come first, the same order paser reads them in.
            BufWriter.Write(base.GetBinary());
            if (BaseData != null)
                BufWriter.Write(BaseData.GetBinary());

            return Packet.ToArray();
        }
    }

    public class TA1_PositionMsg_EngineAlert : TA1_PositionMsg_GPS
    {
        private TA1_ExtendPosData_EngineAlert BaseData;
         
        public TA1_PositionMsg_EngineAlert() { }

        public TA1_PositionMsg_EngineAlert(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // Same split as the barcode message; the engine alert parser reads only its first
            // value from the slice it is given, so extra declared bytes are skipped.
            int cancatDataLength = FDataLength - PositionBodySize;
            if (bodyData.Length >= cancatDataLength)
            {
                BaseData = new TA1_ExtendPosData_EngineAlert(msginfo, bodyData, cancatDataLength);
            }
        }

        public override string DataToString()
        {
            StringBuilder ret = new StringBuilder(256);
            ret.Append(base.DataToString());

            if (BaseData != null)
            {
                ret.Append(",");
                // With no block, the line ends after the GPS fields with no trailing comma.
                ret.Append(BaseData.DataToString());
            }
            return ret.ToString();
        }

        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg ret = base.DataToStruct();
            // The struct and this message share one engine alert object.
            ret.ExtendPosData = BaseData;
            return ret;
        }

        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Throws InvalidCastException if the imported block is not an engine alert.
                BaseData = (TA1_ExtendPosData_EngineAlert)PosData.ExtendPosData;
            }

        }

        /// <summary>
        /// When BaseData is null, that is, when the body was too short to hold the alert block, only
        /// the position bytes are written.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            // Base bytes first, then the alert bytes when present, with nothing in between.
            BufWriter.Write(base.GetBinary());
            if (BaseData != null)
                BufWriter.Write(BaseData.GetBinary());

            return Packet.ToArray();
        }       

    }

    public class TA1_PositionMsg_SpeedAlert : TA1_PositionMsg_GPS
    {
        private TA1_ExtendPosData_SpeedAlert BaseData;

        public TA1_PositionMsg_SpeedAlert() { }

        public TA1_PositionMsg_SpeedAlert(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // Runs for every connection type, text paths included; the speed alert parser gets the
            // same body and the remaining length.
            int cancatDataLength = FDataLength - PositionBodySize;
            if (bodyData.Length >= cancatDataLength)
            {
                BaseData = new TA1_ExtendPosData_SpeedAlert(msginfo, bodyData, cancatDataLength);
            }
        }


        public override string DataToString()
        {
            StringBuilder ret = new StringBuilder(256);
            ret.Append(base.DataToString());

            if (BaseData != null)
            {
                ret.Append(",");
                ret.Append(BaseData.DataToString());
            }
            return ret.ToString();
        }

        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg ret = base.DataToStruct();
            ret.ExtendPosData = BaseData;
            return ret;
        }

        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // A block of another kind makes the cast throw, and a null one keeps the current
                // BaseData, so an Import after parsing can keep the parsed block.
                BaseData = (TA1_ExtendPosData_SpeedAlert)PosData.ExtendPosData;
            }

        }

        /// <summary>
        /// The extended bytes are written only when BaseData is set.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            BufWriter.Write(base.GetBinary());
            if (BaseData != null)
                BufWriter.Write(BaseData.GetBinary());

            return Packet.ToArray();
        }
    }

    public class TA1_PositionMsg_PowerAlert : TA1_PositionMsg_GPS
    {
        private TA1_ExtendPosData_PowerAlert BaseData;

        public TA1_PositionMsg_PowerAlert() { }

        public TA1_PositionMsg_PowerAlert(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // When bodyData is shorter than the declared block length, the power alert is not
            // parsed at all and BaseData stays null for a new message.
            int cancatDataLength = FDataLength - PositionBodySize;
            if (bodyData.Length >= cancatDataLength)
            {
                BaseData = new TA1_ExtendPosData_PowerAlert(msginfo, bodyData, cancatDataLength);
            }
        }


        public override string DataToString()
        {
            StringBuilder ret = new StringBuilder(256);
            ret.Append(base.DataToString());

            if (BaseData != null)
            {
                ret.Append(",");
                ret.Append(BaseData.DataToString());
            }
            return ret.ToString();
        }

        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg ret = base.DataToStruct();
            // null is passed on when no power alert was parsed or imported.
            ret.ExtendPosData = BaseData;
            return ret;
        }


        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Throws InvalidCastException for a block of another kind.
                BaseData = (TA1_ExtendPosData_PowerAlert)PosData.ExtendPosData;
            }

        }

        /// <summary>
        /// The power alert block is written only when one was parsed or imported.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            BufWriter.Write(base.GetBinary());
            if (BaseData != null)
                BufWriter.Write(BaseData.GetBinary());

            return Packet.ToArray();

        }

    }

    public class TA1_PositionMsg_ImpactDetectedAlert : TA1_PositionMsg_GPS
    {
        private TA1_ExtendPosData_ImpactDetectedAlert BaseData;

        public TA1_PositionMsg_ImpactDetectedAlert() { }

        public TA1_PositionMsg_ImpactDetectedAlert(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // The impact block receives the body as base.paser left it, with the length that
            // remains after the position fields.
            int cancatDataLength = FDataLength - PositionBodySize;
            if (bodyData.Length >= cancatDataLength)
            {
                BaseData = new TA1_ExtendPosData_ImpactDetectedAlert(msginfo, bodyData, cancatDataLength);
            }
        }


        public override string DataToString()
        {
            StringBuilder ret = new StringBuilder(256);
            ret.Append(base.DataToString());

            if (BaseData != null)
            {
                ret.Append(",");
                ret.Append(BaseData.DataToString());
            }
            return ret.ToString();
        }

        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg ret = base.DataToStruct();
            // The struct holds the same impact object as this message.
            ret.ExtendPosData = BaseData;
            return ret;
        }

        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // The cast throws when the imported block is not an impact block.
                BaseData = (TA1_ExtendPosData_ImpactDetectedAlert)PosData.ExtendPosData;
            }

        }

        /// <summary>
        /// The impact block is written only when it was set.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            BufWriter.Write(base.GetBinary());
            if (BaseData != null)
                BufWriter.Write(BaseData.GetBinary());

            return Packet.ToArray();

        }
    }

    public class TA1_PositionMsg_Idle : TA1_PositionMsg_GPS
    {
        private TA1_ExtendPosData_Idle BaseData;

        public TA1_PositionMsg_Idle() { }

        public TA1_PositionMsg_Idle(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // Same length rule as the other extended messages, applied to the idle block.
            int cancatDataLength = FDataLength - PositionBodySize;
            if (bodyData.Length>= cancatDataLength)
            {
				BaseData =new TA1_ExtendPosData_Idle(msginfo, bodyData, cancatDataLength);
            }
        }


        public override string DataToString()
        {
            StringBuilder ret = new StringBuilder(256);
			ret.Append(base.DataToString());

            if(BaseData!=null)
            {
                ret.Append(",");
				// The idle text comes after the GPS text and one comma.
				ret.Append(BaseData.DataToString());
            }
            return ret.ToString();
        }

        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg ret = base.DataToStruct();
            ret.ExtendPosData = BaseData;
            return ret;
        }

        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // An imported block of another kind makes this cast throw.
                BaseData = (TA1_ExtendPosData_Idle)PosData.ExtendPosData;
            }

        }

        /// <summary>
        /// The idle bytes, when BaseData is set, are appended after the position bytes.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            BufWriter.Write(base.GetBinary());
            if (BaseData != null)
                BufWriter.Write(BaseData.GetBinary());

            return Packet.ToArray();

        }
    }

    public class TA1_PositionMsg_CanBox : TA1_PositionMsg_GPS
    {
        private TA1_ExtendPosData_CanBox BaseData;

        public TA1_PositionMsg_CanBox() { }

        public TA1_PositionMsg_CanBox(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // Same length rule, applied to the CanBox block.
            int cancatDataLength = FDataLength - PositionBodySize;
            if (bodyData.Length >= cancatDataLength)
            {
                BaseData = new TA1_ExtendPosData_CanBox(msginfo, bodyData, cancatDataLength);
            }
        }

        public override string DataToString()
        {
            StringBuilder ret = new StringBuilder(256);
            ret.Append(base.DataToString());

            if (BaseData != null)
            {
                ret.Append(",");
                ret.Append(BaseData.DataToString());
            }
            return ret.ToString();
        }

        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg ret = base.DataToStruct();
            // Shares the CanBox object with the returned struct.
            ret.ExtendPosData = BaseData;
            return ret;
        }

        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Throws InvalidCastException for any block that is not a CanBox block; null keeps
                // the current one.
                BaseData = (TA1_ExtendPosData_CanBox)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// When BaseData is set, the vehicle bus bytes are appended directly after the position
        /// bytes.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            BufWriter.Write(base.GetBinary());
            if (BaseData != null)
                BufWriter.Write(BaseData.GetBinary());

            return Packet.ToArray();

        }
    }

    /// <summary>
    /// Clock message with six one-byte clock fields; it derives from TA1_PositionMsg directly, so
    /// it has no GPS fields.
    /// </summary>
    public class TA1_PositionMsg_MsgHeartBeat : TA1_PositionMsg
    {
        private SA1_PosCommand_Heartbeat BaseData;

        /// <summary>
        /// Wraps an existing clock record as is; this constructor assigns only BaseData.
        /// </summary>
        public TA1_PositionMsg_MsgHeartBeat(SA1_PosCommand_Heartbeat HeartbeatData)
        {
            BaseData = HeartbeatData;
        }

        /// <summary>
        /// The year is kept as two digits, so 2024 is stored as 24, as in the P1 and U1 heartbeats.
        /// </summary>
        public TA1_PositionMsg_MsgHeartBeat(DateTime RTCTime)
        {
            // Milliseconds and the DateTime Kind are dropped; only the six calendar and clock
            // fields are kept.
            BaseData.RTCHour = (byte)RTCTime.Hour;
            BaseData.RTCMinute = (byte)RTCTime.Minute;
            BaseData.RTCSeconds = (byte)RTCTime.Second;
            BaseData.RTCYear = (byte)(RTCTime.Year % 100);
            BaseData.RTCMonth = (byte)RTCTime.Month;
            BaseData.RTCDay = (byte)RTCTime.Day;
        }

        public TA1_PositionMsg_MsgHeartBeat(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            // Set before the switch, so it holds even for connection types the switch ignores.
            FPosMsgType = EPositionMsg_MsgType.HeartBeatMsg;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    MsgInfo = msginfo;
                    // The header comes first: modem ID, message ID and data length, each read from
                    // bodyData by ref. The clock bytes follow in the order hour, minute, seconds,
                    // year, month, day.
                    FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
                    FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);
                    FDataLength = TByteArray.UInt16ConvertSequela(ref bodyData);

                    BaseData.RTCHour = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCMinute = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCSeconds = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCYear = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCMonth = TByteArray.ByteConvert(ref bodyData);
                    BaseData.RTCDay = TByteArray.ByteConvert(ref bodyData);
                    // Building t makes DateTime throw ArgumentOutOfRangeException when the bytes
                    // do not form a valid date and time, e.g. month 13, day 31 in month 4 or a
                    // year byte of 0; the year byte is used as is, so 24 means year 24.
                    DateTime t = new DateTime(BaseData.RTCYear, BaseData.RTCMonth, BaseData.RTCDay, BaseData.RTCHour, BaseData.RTCMinute, BaseData.RTCSeconds);

                    break;
                default:
                    // Other connection types return before MsgInfo, the header fields or the clock
                    // fields are assigned.
                    return;
            }
        }

        public override string DataToString()
        {
            string ret = "";
            // Output: modem ID, message ID and data length, comma-separated, then the clock
            // record's own text.
            ret = ret + FModemID.ToString() + ",";
            ret = ret + FMessageID.ToString() + ",";
            ret = ret + FDataLength.ToString() + ",";
            ret += BaseData.DataToString();
            return ret;
        }

        public SA1_PosCommand_Heartbeat DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// Writes the six clock bytes in the order the tcp and udp constructor reads them, so the
        /// payload is always 6 bytes; it is private and used by Get_Heartbeat.
        /// </summary>
        private byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            BufWriter.Write(BaseData.RTCHour);
            BufWriter.Write(BaseData.RTCMinute);
            BufWriter.Write(BaseData.RTCSeconds);
            BufWriter.Write(BaseData.RTCYear);
            BufWriter.Write(BaseData.RTCMonth);
            BufWriter.Write(BaseData.RTCDay);

            return Packet.ToArray();
        }

        /// <summary>
        /// Builds a whole outgoing frame: transaction ID, protocol version, QoS, modem ID, command
        /// code, payload length, payload.
        /// </summary>
        public byte[] Get_Heartbeat(ushort TransactionID, ulong FModemID)
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);
            // The payload is built first because its length goes into the header ahead of it.
            byte[] payload = GetBinary();

            ushort length = (ushort)payload.Length;
            BufWriter.Write(TByteArray.GetBytesSequela(TransactionID));
            BufWriter.Write((byte)(0));//byte protocol_version;
            BufWriter.Write((byte)(2));//byte qos;
            // FModemID here is the parameter, which hides the field of the same name, so the ID
            // passed in is written rather than one parsed earlier.
            BufWriter.Write(TByteArray.GetBytesSequela(FModemID));
            BufWriter.Write(TByteArray.GetBytesSequela((UInt16)PositionCommand.SetHeartBeat));
            // Unlike the fields above, the length goes through BitConverter, so its byte order is
            // the host's (see BitConverter.IsLittleEndian) rather than TByteArray's; a 6-byte
            // payload gives 06 00 on a little-endian host.
            Byte[] tempbyte = BitConverter.GetBytes(length);
            BufWriter.Write(tempbyte);
            BufWriter.Write(payload);
            return Packet.ToArray();
        }

    }

    /// <summary>
    /// One camera image package, parsed from tcp or udp only and checked for length and XOR
    /// checksum before its bytes are kept.
    /// </summary>
    public class TA1_PositionMsg_MsgCCD : TA1_PositionMsg    
    {
        private SA1_PosCommand_CCD BaseData;

        public TA1_PositionMsg_MsgCCD(TA1_MsgInfo msginfo, byte[] bodyData)
        {
            FPosMsgType = EPositionMsg_MsgType.CCDMsg;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    MsgInfo = msginfo;
                    FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
                    // No data length is read here; the package header follows the message ID
                    // directly.
                    FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);

                    BaseData.CameraID = TByteArray.ByteConvert(ref bodyData);
                    BaseData.TotalDataLength = TByteArray.UInt16ConvertSequela(ref bodyData);
                    BaseData.PackageNumber = TByteArray.UInt16ConvertSequela(ref bodyData);
                    // PackageDataLength is the number of image bytes in this package;
                    // TotalDataLength is stored but not checked here.
                    BaseData.PackageDataLength = TByteArray.UInt16ConvertSequela(ref bodyData);
                    // An empty remainder, or a declared length beyond what remains, throws a plain
                    // Exception naming the modem, camera and package before anything is copied.
                    if (bodyData.Length == 0 || BaseData.PackageDataLength > bodyData.Length)
                    {
                        String lenMsg = "CCD Image Length Error |ModemID |" + FModemID.ToString() + " |CameraID |" + BaseData.CameraID.ToString() + " |PackageNumber |" + BaseData.PackageNumber.ToString();
                        throw new Exception(lenMsg);
                    }
                    BaseData.CameraData = new byte[BaseData.PackageDataLength];
                    // XOR of all image bytes: bytes 01, 02 and 04 give 07, which the checksum byte
                    // must equal.
                    byte xor=0;
                    for (int i = 0; i < BaseData.PackageDataLength; i++)
                    {
                        BaseData.CameraData[i] = bodyData[i];
                        xor = (byte)(bodyData[i] ^ xor);
                    }
                    // The checksum is read from the last byte of the remaining body, not from the
                    // byte right after the image.
                    BaseData.CheckSum = bodyData[bodyData.Length - 1];
                    if (BaseData.CheckSum != xor)
                    {
                        String msg="CCD Image CheckSum Error |ModemID |"+FModemID.ToString()+" |CameraID |"+BaseData.CameraID.ToString()+" |PackageNumber |"+BaseData.PackageNumber.ToString();
                        throw new Exception(msg);
                    }
                    // Computed rather than read; a 512-byte package gives 18 + 512 = 530.
                    FDataLength = (ushort)(18 + BaseData.PackageDataLength);
                    break;
                default:
                    // Other connection types return before the header and package fields are
                    // assigned.
                    return;
            }
        }

        public override string DataToString()
        {
            string ret = "";
            // Output: modem ID and message ID, then the package record's text.
            ret = ret + ModemID.ToString() + ",";
            ret = ret + MessageID.ToString() + ",";
            ret += BaseData.DataToString();
            return ret;
        }

        public SA1_PosCommand_CCD DataToStruct()
        {
            return BaseData;
        }
    }

    /// <summary>
    /// Carries an image already gathered into a MemoryStream, with the modem, message and camera
    /// IDs passed in rather than parsed from a body.
    /// </summary>
    public class TA1_PositionMsg_MsgCCDComplete : TA1_PositionMsg
    {
        private SA1_PosCommand_CCDOutput BaseData;

        /// <summary>
        /// Takes TMsgInfo rather than TA1_MsgInfo; this constructor does not assign FDataLength.
        /// </summary>
        public TA1_PositionMsg_MsgCCDComplete(TMsgInfo msginfo, ulong ModemID, ushort MessageID, byte CamerID, MemoryStream CCDbuf)
        {
            // Uses the same CCDMsg type as the package message, so the type alone does not tell
            // the two apart.
            FPosMsgType = EPositionMsg_MsgType.CCDMsg;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    MsgInfo = msginfo;
                    FModemID = ModemID;
                    FMessageID = MessageID;

                    BaseData.CameraID = CamerID;
                    // MemoryStream.ToArray copies the whole content whatever the stream's
                    // Position, so CCDbuf need not be rewound.
                    BaseData.Image = CCDbuf.ToArray();
                    break;
                default:
                    // Other connection types return before the IDs and image are assigned.
                    return;
            }
        }

        public override string DataToString()
        {
            string ret = "";
            // Same layout as the package message's text: modem ID, message ID, then the image
            // record's text.
            ret = ret + ModemID.ToString() + ",";
            ret = ret + MessageID.ToString() + ",";
            ret += BaseData.DataToString();
            return ret;
        }

        public SA1_PosCommand_CCDOutput DataToStruct()
        {
            return BaseData;
        }
    }
}
