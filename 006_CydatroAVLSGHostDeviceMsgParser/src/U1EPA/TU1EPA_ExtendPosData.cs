/*
 * Decodes the extension part of comma-separated position reports and turns it back into text or
 * binary. Each TU1EPA_ExtendPosData subclass is built in one of two ways. One is from the raw
 * body: the body is decoded as text, split on commas, and the fields from index 15 on are parsed.
 * The other is from an already filled value. Either way, the data is served through DataToString,
 * DataToStruct and GetBinary. The two position-message subclasses first run the GPS base parse and
 * then build their extension from the same body, so their text and binary forms are the base
 * output followed by the extension output. Numeric fields go through the .NET Parse methods, so a
 * malformed non-empty field throws rather than being skipped.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;

using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    /// <summary>
    /// 车辆OBDII 加速度数据
    /// </summary>
    public class TU1EPA_PositionMsg_OBDJAD :TU1EPA_PositionMsg_GPS
    {
        /// <summary>
        /// Extension decoded from the same body as the GPS fields. It is set by paser or replaced
        /// by Import, and read by DataToString, DataToStruct and GetBinary, which all assume it is
        /// not null.
        /// </summary>
        private TU1EPA_ExtendPosData_OBDJAD BaseData;

        /// <summary>
        /// Leaves BaseData null. Import with non-null ExtendPosData must follow before the text or
        /// binary methods are used, or they throw NullReferenceException.
        /// </summary>
        public TU1EPA_PositionMsg_OBDJAD() { }
        
        /// <summary>
        /// 位置点信息
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_PositionMsg_OBDJAD(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            // Calling the virtual paser here runs the override below, so both the GPS fields and
            // BaseData are filled before the object is returned.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {
            // The base parse runs first. Because bodyData is passed by ref, the extension is built
            // from whatever array the base parse leaves in it.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_OBDJAD(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder result = new StringBuilder(256);
            // Example: base text "A" and extension text "B" give "A,B". The comma is added even
            // when the extension text is empty.
            result.Append(base.DataToString());
            result.Append(",");
            result.Append(BaseData.DataToString());
            return result.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg result = base.DataToStruct();
            // The struct from the base carries the GPS fields. A reference to this extension
            // object is stored in ExtendPosData rather than a copy of its values.
            result.ExtendPosData = BaseData;
            return result;
        }

        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // A null ExtendPosData keeps the current BaseData. An extension of any other
                // subclass makes this cast throw InvalidCastException.
                this.BaseData = (TU1EPA_ExtendPosData_OBDJAD)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);
            // Write(byte[]) adds no length prefix, so the result is the base bytes directly
            // followed by the extension bytes. A reader needs the base length to split them.
            sw.Write(base.GetBinary());
            sw.Write(BaseData.GetBinary());

            return stream.ToArray();
        }
    }

    /// <summary>
    /// 点火DTC
    /// </summary>
    public class TU1EPA_PositionMsg_OBDDTC : TU1EPA_PositionMsg_GPS
    {
        /// <summary>
        /// Trouble-code list parsed from the same body as the GPS fields. The members below follow
        /// the same order and null rules as the acceleration message above.
        /// </summary>
        private TU1EPA_ExtendPosData_OBDDTC BaseData;

        public TU1EPA_PositionMsg_OBDDTC() { }
        
        /// <summary>
        /// 位置点信息
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_PositionMsg_OBDDTC(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // The extension reads the code count at field 15 and the codes after it. A body that
            // is too short leaves it with an empty array, not null.
            BaseData = new TU1EPA_ExtendPosData_OBDDTC(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder result = new StringBuilder(256);
            result.Append(base.DataToString());
            result.Append(",");
            result.Append(BaseData.DataToString());
            return result.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg result = base.DataToStruct();
            result.ExtendPosData = BaseData;
            return result;
        }

        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Throws InvalidCastException when the imported extension is not a trouble-code
                // list.
                this.BaseData = (TU1EPA_ExtendPosData_OBDDTC)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);
            sw.Write(base.GetBinary());
            // The appended part starts with a one-byte count, followed by two bytes per code, so n
            // codes add 1 + 2 × n bytes.
            sw.Write(BaseData.GetBinary());

            return stream.ToArray();
        }
    }

    /// <summary>
    /// Common base of every extension. The type tag is set by each subclass constructor, and each
    /// subclass supplies the text and binary forms that a position message appends to its own.
    /// </summary>
    public abstract class TU1EPA_ExtendPosData
    {
        /// <summary>
        /// Tag matching the concrete subclass. Every constructor in this document sets it before
        /// doing anything else, so it is set even when parsing later throws out of the constructor.
        /// </summary>
        public ExtendPosDataType type;

        public abstract string DataToString();

        public abstract byte[] GetBinary();
    }

    /// <summary>
    /// 单点标准扩展
    /// </summary>
    public class TU1EPA_ExtendPosData_Statnard : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_Standard BaseData;

        /// <summary>
        /// The standard extension uses fields 15 to 18 as speed, mileage, RPM and voltage, with an
        /// empty field read as 0, and the optional field 19 as the MITATO extension. This body is
        /// decoded with Encoding.Default, whereas the other extensions use ASCII, so the result
        /// depends on the machine's code page. When there are fewer than 19 fields, every member
        /// keeps its default.
        /// </summary>
        public TU1EPA_ExtendPosData_Statnard(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.Statndard;
            //数据转换
            string strData = System.Text.Encoding.Default.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count >= 19)
            {
                // Each of fields 15 to 18 goes through int.Parse, so a non-empty value such as
                // "12.5" or "abc" throws FormatException; only the empty string maps to 0.
                // Example: fields "60","1200","","13" give speed 60, mileage 1200, RPM 0 and
                // voltage 13.
                if (divs[15] != "")
                    BaseData.EPA_Speed = int.Parse(divs[15]);
                else
                    BaseData.EPA_Speed = 0;
                if (divs[16] != "")
                    BaseData.EPA_Mileage = int.Parse(divs[16]);
                else
                    BaseData.EPA_Mileage = 0;
                if (divs[17] != "")
                    BaseData.EPA_RPM = int.Parse(divs[17]);
                else
                    BaseData.EPA_RPM = 0;
                if (divs[18] != "")
                    BaseData.EPA_Voltage = int.Parse(divs[18]);
                else
                    BaseData.EPA_Voltage = 0;
                // With exactly 19 fields this block is skipped and MITATOExtend keeps its default.
                // With 20 or more, field 19 is copied as text without any parsing.
                if(divs.Count >= 20)
                {
                    if (divs[19] != "")
                        BaseData.MITATOExtend = divs[19];
                    else
                        BaseData.MITATOExtend = "";
                }
            }
        }

        /// <summary>
        /// Wraps data that is already decoded, so nothing is parsed or checked.
        /// </summary>
        public TU1EPA_ExtendPosData_Statnard(SU1EPA_ExtPositionMsg_Standard Data)
        {
            type = ExtendPosDataType.Statndard;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_Standard DataToStruct()
        {
            // Returns the stored value as it is. No field is recomputed.
            return BaseData;
        }

        /// <summary>
        /// Returns null, unlike every other extension here, so any code that appends extension
        /// bytes has to handle a null result.
        /// </summary>
        public override byte[] GetBinary()
        {
            //?? 无此协议
            return null;
        }
    }
   

    /// <summary>
    /// GEO 扩展
    /// </summary>
    public class TU1EPA_ExtendPosData_GeoFence : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_GeoFence BaseData;

        public TU1EPA_ExtendPosData_GeoFence(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.GeoFence;

            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            // Field 15 exists only when there are at least 16 fields. byte.Parse then accepts 0 to
            // 255, so "256" or an empty field throws.
            if (divs.Count > 15)
            {
                BaseData.GeoFenceIndex = byte.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_GeoFence(SU1EPA_ExtPositionMsg_GeoFence GeoFenceData)
        {
            type = ExtendPosDataType.GeoFence;

            BaseData = GeoFenceData;
        }

        public override  string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_GeoFence DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // The binary form holds only the index, none of the other fields of the body.
            sw.Write(BaseData.GeoFenceIndex);

            return stream.ToArray();
        }
    }


    /// <summary>
    /// RFID 扩展
    /// </summary>
    public class TU1EPA_ExtendPosData_RFID : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_RFID BaseData;

        /// <summary>
        /// RFID解码方式
        /// </summary>
        private ERFIDDecorder FRFIDDecorder;

        public TU1EPA_ExtendPosData_RFID(TU1EPA_MsgInfo msginfo, byte[] bodyData,ERFIDDecorder RFIDDecorder)
        {
            type = ExtendPosDataType.RFID;
            FRFIDDecorder = RFIDDecorder;

            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // Field 15 is the tag. With 15 or fewer fields, RFID keeps its default.
                string RFIDData = divs[15];
                switch (FRFIDDecorder)
                {
                    case ERFIDDecorder.Original://转换
                        // Original treats the field as hex text. Taking ConverHexToBytes as
                        // turning each hex pair into a byte, "4142" becomes bytes 0x41, 0x42 and
                        // then the text "AB".
                        BaseData.RFID = System.Text.Encoding.ASCII.GetString(TByteArray.ConverHexToBytes(RFIDData));
                        break;
                    case ERFIDDecorder.Standard://原码
                        // Standard keeps the field text exactly as received.
                        BaseData.RFID = RFIDData;
                        break;
                    default:
                        // Any other decoder value leaves RFID unset.
                        break;
                }
            }
        }

        public TU1EPA_ExtendPosData_RFID(SU1EPA_ExtPositionMsg_RFID GeoFenceData)
        {
            type = ExtendPosDataType.RFID;

            BaseData = GeoFenceData;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_RFID DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // Writes the tag as bare ASCII bytes with no length prefix, so the output ends where
            // the tag ends. Characters outside ASCII become '?'.
            byte[] data = System.Text.Encoding.ASCII.GetBytes(BaseData.RFID);
            sw.Write(data);

            return stream.ToArray();
        }
    }


    /// <summary>
    /// 油量容量扩展
    /// </summary>
    public class TU1EPA_ExtendPosData_FUEL : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_FUEL BaseData;

        public TU1EPA_ExtendPosData_FUEL(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.FUEL;

            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            // Needs at least 18 fields for indices 15 to 17. The values go through ushort.Parse,
            // so a negative temperature such as "-5" throws OverflowException.
            if (divs.Count > 17)
            {
                BaseData.Frequency = ushort.Parse(divs[15]);
                BaseData.Temperature = ushort.Parse(divs[16]);
                BaseData.TankLevel = ushort.Parse(divs[17]);
            }
        }

        public TU1EPA_ExtendPosData_FUEL(SU1EPA_ExtPositionMsg_FUEL Data)
        {
            type = ExtendPosDataType.FUEL;

            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_FUEL DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // The byte layout of each value is left to TByteArray.GetBytesSequela rather than to
            // BinaryWriter's own integer writers, which several other extensions use.
            sw.Write(TByteArray.GetBytesSequela(BaseData.Frequency));
            sw.Write(TByteArray.GetBytesSequela(BaseData.Temperature));
            sw.Write(TByteArray.GetBytesSequela(BaseData.TankLevel));

            return stream.ToArray();
        }
    }

    /// <summary>
    /// 后方感应装置（BDS）扩展
    /// </summary>
    public class TU1EPA_ExtendPosData_BackDistance : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_BackDistance BaseData;

        public TU1EPA_ExtendPosData_BackDistance(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.BackDistance;

            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // int.Parse accepts negative distances here, unlike the unsigned parses in most
                // other extensions.
                BaseData.BackDistance = int.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_BackDistance(SU1EPA_ExtPositionMsg_BackDistance Data)
        {
            type = ExtendPosDataType.BackDistance;

            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_BackDistance DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // As in the fuel extension, the bytes come from TByteArray.GetBytesSequela.
            sw.Write(TByteArray.GetBytesSequela(BaseData.BackDistance));

            return stream.ToArray();
        }
    }

    /// <summary>
    /// 车载条形码
    /// </summary>
    public class TU1EPA_ExtendPosData_BarCode : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_BarCode BaseData;

        public TU1EPA_ExtendPosData_BarCode(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.BarCode;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // The bar code is kept as raw text with no parsing, so this step cannot throw.
                // With 15 or fewer fields it keeps its default.
                BaseData.BarCode = divs[15];
            }
        }

        public TU1EPA_ExtendPosData_BarCode(SU1EPA_ExtPositionMsg_BarCode BarCode)
        {
            type = ExtendPosDataType.BarCode;

            BaseData = BarCode;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_BarCode DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // Write(string) puts the length first as a 7-bit-encoded integer and then the UTF-8
            // bytes, unlike the RFID extension, which writes bare ASCII. A null bar code throws
            // ArgumentNullException.
            sw.Write(BaseData.BarCode);

            return stream.ToArray();
        }
    }

    /// <summary>
    /// List of trouble codes. Each entry keeps the raw 16-bit code and the text form built from it
    /// by GetTroubleCode.
    /// </summary>
    public class TU1EPA_ExtendPosData_OBDDTC : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDDTC[] BaseData;

        public TU1EPA_ExtendPosData_OBDDTC(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDDTC;
            // Starts as an empty array, so DataToString and GetBinary still work when the body is
            // too short to parse.
            BaseData = new SU1EPA_ExtPositionMsg_OBDDTC[0];

            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // The count goes through byte.Parse, so a count above 255, an empty count or a
                // non-numeric count throws.
                byte Count = byte.Parse(divs[15]);
                // Field 15 plus Count codes must all be present, meaning divs.Count must be at
                // least Count + 16. When it is shorter, BaseData stays an empty array.
                if (divs.Count > Count + 15)
                {
                    BaseData = new SU1EPA_ExtPositionMsg_OBDDTC[Count];
                    for (int i = 0; i < Count; i++)
                    {
                        // Codes follow the count at indices 16 to Count + 15. Example: fields
                        // "2","769","1024" give DTC 769 with text "P0301" and DTC 1024 with text
                        // "P0400".
                        BaseData[i].DTC = ushort.Parse(divs[i + 16]);
                        BaseData[i].TroubleCode = GetTroubleCode(BaseData[i].DTC);
                    }
                }
            }
        }

        /// <summary>
        /// Builds a five-character code from the two bytes of DTC. The top two bits of the high
        /// byte choose P, C, B or U. The remaining 14 bits become one digit from 0 to 3 followed by
        /// three lowercase hex digits.
        /// </summary>
        public static string GetTroubleCode(ushort DTC)
        {
            string Data = "";
            // BitConverter follows machine byte order, so on a little-endian machine DTCByte[1] is
            // the high byte and DTCByte[0] the low byte.
            byte[] DTCByte = BitConverter.GetBytes(DTC);
            if (DTCByte.Length == 2)
            {
                // Reading GetBitFromValue's arguments as bit offset and width, this takes bits 6
                // and 7 of the high byte. For DTC 0x0301 the high byte 0x03 has both bits clear,
                // giving "P".
                switch (TByteArray.GetBitFromValue(DTCByte[1], 6, 2))
                {
                    case 0:
                        Data = "P";
                        break;
                    case 1:
                        Data = "C";
                        break;
                    case 2:
                        Data = "B";
                        break;
                    case 3:
                        Data = "U";
                        break;
                }
                // Continuing with 0x0301: high-byte bits 4 and 5 give "0" and its low nibble gives
                // "3". The low byte 0x01 then gives "0" and "1", for "P0301". Nibbles from 10 to
                // 15 print as lowercase a to f.
                Data += TByteArray.GetBitFromValue(DTCByte[1], 4, 2).ToString("x");
                Data += TByteArray.GetBitFromValue(DTCByte[1], 0, 4).ToString("x");
                Data += TByteArray.GetBitFromValue(DTCByte[0], 4, 4).ToString("x");
                Data += TByteArray.GetBitFromValue(DTCByte[0], 0, 4).ToString("x");
            }
            else return "";
            return Data;
        }

        public TU1EPA_ExtendPosData_OBDDTC(SU1EPA_ExtPositionMsg_OBDDTC[] OBDDTC)
        {
            type = ExtendPosDataType.OBDDTC;

            BaseData = OBDDTC;
        }

        public override string DataToString()
        {
            // The count comes first, then each entry's own text, separated by commas. An empty
            // list gives just "0".
            string Data = BaseData.Length.ToString();
            for (int i = 0; i < BaseData.Length; i++)
            {
                Data += ",";
                Data += BaseData[i].DataToString();
            }
            return Data;
        }

        public SU1EPA_ExtPositionMsg_OBDDTC[] DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // Convert.ToByte throws OverflowException when an array passed to the array
            // constructor holds more than 255 entries. Arrays from the body parse cannot exceed
            // that, since their count is parsed as a byte.
            sw.Write(Convert.ToByte(this.BaseData.Length));
            for (int i = 0; i < BaseData.Length; i++)
            {
                // Each DTC is a ushort, which BinaryWriter writes as two bytes, low byte first.
                sw.Write(this.BaseData[i].DTC); 
            }
            return stream.ToArray();
        }
    }

    public class TU1EPA_ExtendPosData_OBDRPM : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDRPM BaseData;

        public TU1EPA_ExtendPosData_OBDRPM(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDRPM;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // ushort.Parse accepts only whole values from 0 to 65535. A sign, a decimal point
                // or an empty field throws.
                BaseData.ERPM = ushort.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_OBDRPM(SU1EPA_ExtPositionMsg_OBDRPM Data)
        {
            type = ExtendPosDataType.OBDRPM;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_OBDRPM DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // BinaryWriter writes multi-byte integers little-endian, so the byte count here
            // follows the declared type of ERPM.
            sw.Write(BaseData.ERPM);

            return stream.ToArray();
        }
    }

    public class TU1EPA_ExtendPosData_OBDECT : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDECT BaseData;

        public TU1EPA_ExtendPosData_OBDECT(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDECT;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // byte.Parse limits the temperature to 0 to 255. A negative reading throws
                // OverflowException rather than being stored.
                BaseData.temperature = byte.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_OBDECT(SU1EPA_ExtPositionMsg_OBDECT Data)
        {
            type = ExtendPosDataType.OBDECT;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_OBDECT DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            sw.Write(BaseData.temperature);

            return stream.ToArray();
        }
    }

    public class TU1EPA_ExtendPosData_OBDPDL : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDPDL BaseData;

        public TU1EPA_ExtendPosData_OBDPDL(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDPDL;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // The pedal position must be a whole number from 0 to 255. Anything else,
                // including an empty field, throws.
                BaseData.PedalPosition = byte.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_OBDPDL(SU1EPA_ExtPositionMsg_OBDPDL Data)
        {
            type = ExtendPosDataType.OBDPDL;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_OBDPDL DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            sw.Write(BaseData.PedalPosition);

            return stream.ToArray();
        }
    }

    public class TU1EPA_ExtendPosData_OBDLFL : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDLFL BaseData;

        public TU1EPA_ExtendPosData_OBDLFL(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDLFL;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // The fuel level must be a whole number from 0 to 255, read only from field 15.
                BaseData.FuelLevel = byte.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_OBDLFL(SU1EPA_ExtPositionMsg_OBDLFL Data)
        {
            type = ExtendPosDataType.OBDLFL;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_OBDLFL DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            sw.Write(BaseData.FuelLevel);

            return stream.ToArray();
        }
    }

    public class TU1EPA_ExtendPosData_OBDAFE : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDAFE BaseData;

        public TU1EPA_ExtendPosData_OBDAFE(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDAFE;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // A fractional value such as "12.5" throws FormatException, so this field parses
                // only when it holds whole units.
                BaseData.AverageFuelEconomy = ushort.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_OBDAFE(SU1EPA_ExtPositionMsg_OBDAFE Data)
        {
            type = ExtendPosDataType.OBDAFE;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_OBDAFE DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            sw.Write(BaseData.AverageFuelEconomy);

            return stream.ToArray();
        }
    }

    public class TU1EPA_ExtendPosData_OBDTFU : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDTFU BaseData;

        public TU1EPA_ExtendPosData_OBDTFU(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDTFU;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // Same field position and range as the level extension above: field 15, parsed as
                // a byte from 0 to 255.
                BaseData.FuelLevel = byte.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_OBDTFU(SU1EPA_ExtPositionMsg_OBDTFU Data)
        {
            type = ExtendPosDataType.OBDTFU;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_OBDTFU DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            sw.Write(BaseData.FuelLevel);

            return stream.ToArray();
        }
    }
    
    public class TU1EPA_ExtendPosData_OBDJAD : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_OBDJAD BaseData;

        public TU1EPA_ExtendPosData_OBDJAD(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.OBDJAD;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // ushort.Parse rejects negative acceleration, so only values from 0 to 65535
                // parse.
                BaseData.Acceleration = ushort.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_OBDJAD(SU1EPA_ExtPositionMsg_OBDJAD Data)
        {
            type = ExtendPosDataType.OBDJAD;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_OBDJAD DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            sw.Write(BaseData.Acceleration);

            return stream.ToArray();
        }
    }
    /// <summary>
    /// 引擎报警
    /// </summary>
    public class TU1EPA_ExtendPosData_EngineAlert : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_EngineAlert BaseData;
        
        public TU1EPA_ExtendPosData_EngineAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.EngineAlert;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 15)
            {
                // Only field 15 is read. A body with 16 or more fields but an empty field 15
                // throws FormatException.
                BaseData.ExtVoltage = ushort.Parse(divs[15]);
            }
        }

        public TU1EPA_ExtendPosData_EngineAlert(SU1EPA_ExtPositionMsg_EngineAlert EngineAlert)
        {
            type = ExtendPosDataType.EngineAlert;
            BaseData = EngineAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_EngineAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            sw.Write(BaseData.ExtVoltage);

            return stream.ToArray();
        }
    }

    /// <summary>
    /// 速度报警
    /// </summary>
    public class TU1EPA_ExtendPosData_SpeedAlert : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_SpeedAlert BaseData;

        public TU1EPA_ExtendPosData_SpeedAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.SpeedAlert;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            // Needs at least 18 fields. Max speed, average speed and duration come from fields 15,
            // 16 and 17, in that order.
            if (divs.Count > 17)
            {
                BaseData.MaxSpeed = ushort.Parse(divs[15]);
                BaseData.AvgSpeed = ushort.Parse(divs[16]);
                BaseData.Duration = ushort.Parse(divs[17]);
            }
        }

        public TU1EPA_ExtendPosData_SpeedAlert(SU1EPA_ExtPositionMsg_SpeedAlert SpeedAlert)
        {
            type = ExtendPosDataType.SpeedAlert;
            BaseData = SpeedAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_SpeedAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // Written in the same order they were parsed, so a reader of the binary form gets max
            // speed, average speed, then duration.
            sw.Write(BaseData.MaxSpeed);
            sw.Write(BaseData.AvgSpeed);
            sw.Write(BaseData.Duration);

            return stream.ToArray();
        }
    }

    /// <summary>
    /// 电源报警 - 主电池电压
    /// </summary>
    public class TU1EPA_ExtendPosData_PowerAlert : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_PowerAlert BaseData;

        public TU1EPA_ExtendPosData_PowerAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.PowerAlert;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            // Needs at least 17 fields so that fields 15 and 16 both exist. Example: fields
            // "12","4" give main voltage 12 and battery voltage 4.
            if (divs.Count > 16)
            {
                BaseData.MainVoltage = ushort.Parse(divs[15]);
                BaseData.BatteryVoltage = ushort.Parse(divs[16]);
            }
        }

        public TU1EPA_ExtendPosData_PowerAlert(SU1EPA_ExtPositionMsg_PowerAlert PowerAlert)
        {
            type = ExtendPosDataType.PowerAlert;
            BaseData = PowerAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_PowerAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // Main voltage is written before battery voltage, matching the parse order.
            sw.Write(BaseData.MainVoltage);
            sw.Write(BaseData.BatteryVoltage);

            return stream.ToArray();
        }
    }

    /// <summary>
    /// 碰撞警报
    /// </summary>
    public class TU1EPA_ExtendPosData_ImpactDetectedAlert : TU1EPA_ExtendPosData
    {
        private SU1EPA_ExtPositionMsg_ImpactDetectedAlert BaseData;

        public TU1EPA_ExtendPosData_ImpactDetectedAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.ImpactDetectedAlert;


            string strData = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> divs = TByteArray.divideSring(strData, ",");

            if (divs.Count > 17)
            {
                // sbyte.Parse keeps each axis between -128 and 127, so "128" throws
                // OverflowException. Negative readings are valid.
                BaseData.XAsis = sbyte.Parse(divs[15]);
                BaseData.YAsis = sbyte.Parse(divs[16]);
                BaseData.ZAsis = sbyte.Parse(divs[17]);
            }
        }

        public TU1EPA_ExtendPosData_ImpactDetectedAlert(SU1EPA_ExtPositionMsg_ImpactDetectedAlert ImpactDetectedAlert)
        {
            type = ExtendPosDataType.ImpactDetectedAlert;
            BaseData = ImpactDetectedAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1EPA_ExtPositionMsg_ImpactDetectedAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(stream);

            // The axes are written in X, Y, Z order, the same order they were parsed from fields
            // 15 to 17.
            sw.Write(BaseData.XAsis);
            sw.Write(BaseData.YAsis);
            sw.Write(BaseData.ZAsis);

            return stream.ToArray();
        }
    }
    
}
