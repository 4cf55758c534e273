/*
 * Decodes and re-encodes the optional extension blocks that follow a U1 position report, one class
 * per kind of block. Each class derives from TU1_ExtendPosData, sets the inherited type tag and
 * fills a private BaseData in one of two ways. On tcp/udp it reads a binary body field by field
 * through TByteArray helpers. On sms/console it reads a UTF-16 text body split on commas, where
 * the extension fields start at index 15. A second constructor wraps an already-built value
 * instead of parsing. DataToString, DataToStruct and GetBinary then expose that data as text, as
 * the typed value, or as bytes written in largely the same order the binary constructor reads
 * them.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /***
     * 擴充資料
     ***/

    /***
     * 增加回報週期
     ***/
    public class TU1_ExtendPosData_ReportExtra : TU1_ExtendPosData
    {
        /// <summary>
        /// Holds the decoded report-extra values. Only the members whose bit is set in
        /// ExtraDataMask are filled; the rest keep their defaults.
        /// </summary>
        private SU1_ExtPositionMsg_ReportExtra BaseData;
        //Constructor
        public TU1_ExtendPosData_ReportExtra(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.ReportExtra;
            // The binary (tcp/udp) and text (sms/console) branches fill the same fields in the
            // same mask order. Any other connection type leaves BaseData untouched.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                // Only the first DataLength bytes are copied, so trailing bytes in the buffer
                // never reach the field reads below.
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                // The 16-bit mask comes first. Every later field is read from the same d passed by
                // ref, in ascending bit order, so the bit tests below must stay in this sequence
                // to match the wire layout.
                BaseData.ExtraDataMask = TByteArray.UInt16ConvertSequela(ref d);
                //需根據BaseData.ExtraDataMask來判斷資料正確性，不足或超出則發生錯誤
                if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 0, 1) == 1)
                {
                    // Example: mask 0x0003 (bits 0 and 1) means three 16-bit reads in total: mask,
                    // MainVoltage and BatteryVoltage. The fuel group, the counter and CSQ stay at
                    // their defaults.
                    BaseData.MainVoltage = TByteArray.UInt16ConvertSequela(ref d);
                }
                if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 1, 1) == 1)
                {
                    BaseData.BatteryVoltage = TByteArray.UInt16ConvertSequela(ref d);
                }
                if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 2, 1) == 1)
                {
                    // Bit 2 brings a group of three 16-bit values rather than one, read as
                    // frequency, temperature and tank level in that order.
                    BaseData.FuelData.Frequency = TByteArray.UInt16ConvertSequela(ref d);
                    BaseData.FuelData.Temperature = TByteArray.UInt16ConvertSequela(ref d);
                    BaseData.FuelData.TankLevel = TByteArray.UInt16ConvertSequela(ref d);
                }
                if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 3, 1) == 1)
                {
                    BaseData.Inpulse1Counter = TByteArray.UInt16ConvertSequela(ref d);
                }
                if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 4, 1) == 1)
                {
                    // CSQ is the one single-byte field in this block, so it is read with
                    // ByteConvert instead of a 16-bit read.
                    BaseData.CSQ = TByteArray.ByteConvert(ref d);
                }
                break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                // The text body is decoded as UTF-16 (Encoding.Unicode) over the whole bodyData
                // array. DataLength is not used on this path.
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                // Index 15 is the first extension field after the comma-separated position fields.
                // The mask sits there, and each field enabled by the mask follows at the next
                // index.
                const int ExtDataUnicodeStringBegOffset = 15;
                int codePos = ExtDataUnicodeStringBegOffset;
                // If the split yields 15 or fewer fields there is no mask, and BaseData keeps all
                // its defaults.
                if (dataattlist.Count > codePos)
                {
                    // The mask is parsed as a decimal number, not hex. For example, "5" sets bits
                    // 0 and 2.
                    BaseData.ExtraDataMask = ushort.Parse(dataattlist[codePos]);
                    if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 0, 1) == 1)
                    {
                        // codePos advances only for set bits, so clear bits consume no text field.
                        // Example: with mask 5, MainVoltage is at index 16, and fuel frequency,
                        // temperature and tank level are at 17, 18 and 19.
                        codePos++;
                        // When the text ends early, the index still advances but the field keeps
                        // its default. Every later field then fails the same count check.
                        if (dataattlist.Count > codePos)
                        {
                            BaseData.MainVoltage = ushort.Parse(dataattlist[codePos]);
                        }
                    }
                    if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 1, 1) == 1)
                    {
                        codePos++;
                        if (dataattlist.Count > codePos)
                        {
                            BaseData.BatteryVoltage = ushort.Parse(dataattlist[codePos]);
                        }
                    }
                    if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 2, 1) == 1)
                    {
                        // Jumping by three and then reading codePos-2, codePos-1 and codePos
                        // leaves codePos on the last consumed index, the same rule the
                        // single-field branches keep. The single Count check covers all three
                        // fields.
                        codePos = codePos + 3;
                        if (dataattlist.Count > codePos)
                        {
                            BaseData.FuelData.Frequency = ushort.Parse(dataattlist[codePos - 2]);
                            BaseData.FuelData.Temperature = ushort.Parse(dataattlist[codePos - 1]);
                            BaseData.FuelData.TankLevel = ushort.Parse(dataattlist[codePos]);
                        }
                    }
                    if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 3, 1) == 1)
                    {
                        codePos++;
                        if (dataattlist.Count > codePos)
                        {
                            BaseData.Inpulse1Counter = ushort.Parse(dataattlist[codePos]);
                        }
                    }
                    if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 4, 1) == 1)
                    {
                        codePos++;
                        if (dataattlist.Count > codePos)
                        {
                            // Byte.Parse throws on text that is not a number from 0 to 255, just
                            // as the ushort.Parse calls above throw past 65535. Nothing in this
                            // constructor catches it.
                            BaseData.CSQ = Byte.Parse(dataattlist[codePos]);
                        }
                    }
                }
                else //sms訊息異常
                {
                }
                break;
            }
        }

        /// <summary>
        /// Wraps an already-filled value, for example so it can be encoded with GetBinary, without
        /// parsing any body.
        /// </summary>
        public TU1_ExtendPosData_ReportExtra(SU1_ExtPositionMsg_ReportExtra ReportExtra)
        {
            type = ExtendPosDataType.ReportExtra;
            BaseData = ReportExtra;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        /// <summary>
        /// Gives callers the typed fields instead of the text form produced by DataToString.
        /// </summary>
        public SU1_ExtPositionMsg_ReportExtra DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// Rebuilds the binary form in the same mask-driven order as the tcp/udp constructor: the
        /// mask first, then only the fields whose bits are set.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream MemStrt = new MemoryStream();
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入ExtraDataMask
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.ExtraDataMask));
            //開始先檢查遮罩
            if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 0, 1) == 1)
            {
                // Each enabled field is written only when its bit is set, so clearing a bit in
                // ExtraDataMask before encoding drops that field from the output.
                BinWriter.Write(TByteArray.GetBytesSequela(BaseData.MainVoltage));
            }
            if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 1, 1) == 1)
            {
                BinWriter.Write(TByteArray.GetBytesSequela(BaseData.BatteryVoltage));
            }
            if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 2, 1) == 1)
            {
                BinWriter.Write(TByteArray.GetBytesSequela(BaseData.FuelData.Frequency));
                BinWriter.Write(TByteArray.GetBytesSequela(BaseData.FuelData.Temperature));
                BinWriter.Write(TByteArray.GetBytesSequela(BaseData.FuelData.TankLevel));
            }
            if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 3, 1) == 1)
            {
                BinWriter.Write(TByteArray.GetBytesSequela(BaseData.Inpulse1Counter));
            }
            if (TByteArray.GetBitFromValue(BaseData.ExtraDataMask, 4, 1) == 1)
            {
                // CSQ is written directly rather than through GetBytesSequela, mirroring its
                // single-byte read.
                BinWriter.Write(BaseData.CSQ);
            }
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加圍籬資訊
     ***/
    public class TU1_ExtendPosData_GeoFence : TU1_ExtendPosData
    {
        /// <summary>
        /// Holds only the fence index taken from the body.
        /// </summary>
        private SU1_ExtPositionMsg_GeoFence BaseData;
        //Constructor
        public TU1_ExtendPosData_GeoFence(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.GeoFence;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                // An empty body yields index 0 instead of failing on d[0]. Any bytes after the
                // first are ignored.
                if (d.Length > 0)
                    BaseData.GeoFenceIndex = d[0];
                else
                    BaseData.GeoFenceIndex = 0;
                break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                // Requiring more than 15 fields ensures that index 15
                // (ExtDataUnicodeStringBegOffset) exists before it is read.
                if (dataattlist.Count > 15)
                {
                    // Byte.Parse throws on text outside 0 to 255 or on text that is not a number.
                    BaseData.GeoFenceIndex = Byte.Parse(dataattlist[ExtDataUnicodeStringBegOffset]);
                }
                break;
            }
        }

        public TU1_ExtendPosData_GeoFence(SU1_ExtPositionMsg_GeoFence GeoFenceData)
        {
            type = ExtendPosDataType.GeoFence;
            BaseData = GeoFenceData;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SU1_ExtPositionMsg_GeoFence DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            // The encoded form carries only GeoFenceIndex, mirroring the single value the binary
            // constructor reads.
            MemoryStream MemStrt = new MemoryStream();
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入GeoFenceIndex
            BinWriter.Write(BaseData.GeoFenceIndex);
            //無其他內容
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加RFID資訊
     ***/
    public class TU1_ExtendPosData_RFID : TU1_ExtendPosData
    {
        /// <summary>
        /// The decoded RFID text, stored after whichever decoding FRFIDDecorder selects.
        /// </summary>
        private SU1_ExtPositionMsg_RFID BaseData;
        /// <summary>
        /// Selects how the body is turned into text. Only the parsing constructor sets it; the
        /// wrapping constructor leaves it at the enum default.
        /// </summary>
        private ERFIDDecorder FRFIDDecorder;
        //Constructor
        public TU1_ExtendPosData_RFID(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength, ERFIDDecorder RFIDDecorder)
        {
            type = ExtendPosDataType.RFID;
            // Stored before the switch because both the binary and the text branches choose their
            // decoding by it.
            FRFIDDecorder = RFIDDecorder;
            //0000 S A B,A028D9140000C25D
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                // Original treats the body as hex digits to convert; Standard treats the body as
                // the text itself. Any other value leaves RFID unset.
                switch (FRFIDDecorder)
                {
                    case ERFIDDecorder.Original:
                    byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                    string ASCIIString = System.Text.Encoding.ASCII.GetString(d);
                    // Only the text before the first CR or LF is kept. Split always returns at
                    // least one element, so data[0] exists even when there is no line break.
                    string[] data=ASCIIString.Split(new char[]{'\r', '\n'});
                    if (data.Length>=1)
                        ASCIIString = data[0];                        
                    // The hex text is turned into bytes by ConverHexToBytes, and those bytes are
                    // read back as ASCII.
                    BaseData.RFID = System.Text.Encoding.ASCII.GetString(TByteArray.ConverHexToBytes(ASCIIString));
                    // The result is trimmed first and then passed through ASCIIFilter, so the
                    // stored ID holds only what that filter keeps.
                    BaseData.RFID = TByteArray.ASCIIFilter(BaseData.RFID.Trim());
                    break;
                    case ERFIDDecorder.Standard:
                    byte[] d1 = TByteArray.GetBytes(bodyData, 0, DataLength);
                    // Standard filters the raw bytes before decoding them. It does no hex
                    // conversion and no line splitting.
                    d1=TByteArray.ASCIIFilter(d1);
                    BaseData.RFID = System.Text.Encoding.ASCII.GetString(d1);
            	    break;
                }
                break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                if (dataattlist.Count > 15)
                {
                    // In text form the ID is field 15. Original still expects hex digits there,
                    // while Standard stores the field as is. This path applies no Trim or
                    // ASCIIFilter.
                    string ASCIIString = dataattlist[ExtDataUnicodeStringBegOffset];
                    switch (FRFIDDecorder)
                    {
                        case ERFIDDecorder.Original:
                        BaseData.RFID = System.Text.Encoding.ASCII.GetString(TByteArray.ConverHexToBytes(ASCIIString));
                        break;
                        case ERFIDDecorder.Standard:
                        BaseData.RFID = ASCIIString;
                        break;
                    }
                }
                break;
            }
        }
        /// <summary>
        /// Wraps an existing value. FRFIDDecorder is not set here, because it is only used while
        /// parsing.
        /// </summary>
        public TU1_ExtendPosData_RFID(SU1_ExtPositionMsg_RFID GeoFenceData)
        {
            type = ExtendPosDataType.RFID;
            BaseData = GeoFenceData;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SU1_ExtPositionMsg_RFID DataToStruct()
        {
            return BaseData;
        }
        public override byte[] GetBinary()
        {
            // Writes the stored text as ASCII bytes, not re-encoded as hex and with no line break.
            // RFID must not be null, because Encoding.ASCII.GetBytes throws ArgumentNullException
            // on null.
            MemoryStream MemStrt = new MemoryStream();
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入RFID
            byte[] d = System.Text.Encoding.ASCII.GetBytes(BaseData.RFID);
            // Write(byte[]) emits the raw bytes with no length prefix, unlike Write(string).
            BinWriter.Write(d);
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加I-BUTTON資訊
     ***/
    public class TU1_ExtendPosData_IButton : TU1_ExtendPosData
    {
        /// <summary>
        /// Holds the button ID as text.
        /// </summary>
        private SU1_ExtPositionMsg_IButton BaseData;
        //Constructor
        public TU1_ExtendPosData_IButton(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.IButton;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                // A body shorter than 12 bytes leaves IButtonID unset. Bytes after the first 12
                // are ignored.
                if (d.Length >= 12)
                {
                    // The first 12 bytes are read as ASCII, so the binary ID is always exactly 12
                    // characters.
                    byte[] d1 = TByteArray.GetBytes(d, 0, 12);
                    BaseData.IButtonID = System.Text.Encoding.ASCII.GetString(d1);
                }
                break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                // The text path takes field 15 with no length check, so an ID from text can be any
                // length.
                if (dataattlist.Count > 15)
                {
                    BaseData.IButtonID = dataattlist[ExtDataUnicodeStringBegOffset];
                }
                break;

            }
        }
        public TU1_ExtendPosData_IButton(SU1_ExtPositionMsg_IButton IButton)
        {
            type = ExtendPosDataType.IButton;
            BaseData = IButton;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SU1_ExtPositionMsg_IButton DataToStruct()
        {
            return BaseData;
        }
        public override byte[] GetBinary()
        {
            // Writes the ID as ASCII bytes with no length prefix or padding, so a 12-character ID
            // gives 12 bytes. A null IButtonID makes GetBytes throw.
            MemoryStream MemStrt = new MemoryStream();
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入IButtonID
            byte[] d = System.Text.Encoding.ASCII.GetBytes(BaseData.IButtonID);
            BinWriter.Write(d);
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加Extend FUEL資訊
     ***/
    public class TU1_ExtendPosData_FUEL : TU1_ExtendPosData
    {
        /// <summary>
        /// Holds the three fuel readings; this block carries them with no mask.
        /// </summary>
        private SU1_ExtPositionMsg_FUEL BaseData;
        //Constructor
        public TU1_ExtendPosData_FUEL(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.FUEL;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                // Three 16-bit values in fixed order (frequency, temperature, tank level), the
                // same trio as bit 2 of the report-extra block. No length check precedes these
                // reads.
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                BaseData.Frequency = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.Temperature = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.TankLevel = TByteArray.UInt16ConvertSequela(ref d);
                break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                // Fields 15, 16 and 17 are needed, so the count must exceed 17. With fewer fields
                // all three readings stay at their defaults.
                if (dataattlist.Count > 17)
                {
                    BaseData.Frequency = ushort.Parse(dataattlist[ExtDataUnicodeStringBegOffset]);
                    BaseData.Temperature = ushort.Parse(dataattlist[ExtDataUnicodeStringBegOffset + 1]);
                    BaseData.TankLevel = ushort.Parse(dataattlist[ExtDataUnicodeStringBegOffset + 2]);
                }
                break;
            }
        }
        public TU1_ExtendPosData_FUEL(SU1_ExtPositionMsg_FUEL Data)
        {
            type = ExtendPosDataType.FUEL;
            BaseData = Data;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SU1_ExtPositionMsg_FUEL DataToStruct()
        {
            return BaseData;
        }
        public override byte[] GetBinary()
        {
            // Writes the three readings in the same order the binary constructor reads them.
            MemoryStream MemStrt = new MemoryStream();
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入FUEL
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.Frequency));
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.Temperature));
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.TankLevel));
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加BarCode交易資訊
     ***/
    public class TU1_ExtendPosData_BarCode : TU1_ExtendPosData
    {
        /// <summary>
        /// Holds the scanned code as text.
        /// </summary>
        private SU1_ExtPositionMsg_BarCode BaseData;
        //Constructor
        public TU1_ExtendPosData_BarCode(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.BarCode;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                // The bytes pass through ASCIIFilter before decoding, so the stored code holds
                // only what that filter keeps.
                BaseData.BarCode = System.Text.Encoding.ASCII.GetString(TByteArray.ASCIIFilter(d));
                break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                // The barcode is field 15. It cannot itself contain a comma, because the split
                // would cut it there.
                if (dataattlist.Count > ExtDataUnicodeStringBegOffset)
                {
                    BaseData.BarCode = dataattlist[ExtDataUnicodeStringBegOffset];
                }
                break;
            }
        }
        public TU1_ExtendPosData_BarCode(SU1_ExtPositionMsg_BarCode BarCode)
        {
            type = ExtendPosDataType.BarCode;
            BaseData = BarCode;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SU1_ExtPositionMsg_BarCode DataToStruct()
        {
            return BaseData;
        }
        public override byte[] GetBinary()
        {
            MemoryStream MemStrt = new MemoryStream();
            // Writes the code as ASCII bytes with no length prefix. A null BarCode makes GetBytes
            // throw.
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入BarCode
            BinWriter.Write(System.Text.Encoding.ASCII.GetBytes(BaseData.BarCode));
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加溫度資訊
     ***/
    public class TU1_ExtendPosData_TemperatureSensor : TU1_ExtendPosData
    {
        /// <summary>
        /// One record per sensor. It stays null until a constructor assigns it, and the parsing
        /// constructor assigns it only when the body holds all four sensors.
        /// </summary>
        private SU1_ExtPositionMsg_TemperatureSensor[] BaseData;
        //Constructor
        public TU1_ExtendPosData_TemperatureSensor(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.TemperatureSensor;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                // Each sensor is a 64-bit ID plus a 16-bit temperature, 8 + 2 = 10 bytes, so four
                // sensors need at least 40 bytes. A shorter body leaves BaseData null.
                if (d.Length >= 4 * 10)
                {
                    BaseData = new SU1_ExtPositionMsg_TemperatureSensor[4];
                    for (int i = 0; i < 4; i++)
                    {
                        // For each sensor the ID is read before the temperature, repeated four
                        // times from the same d.
                        BaseData[i].SensorID = TByteArray.UInt64ConvertSequela(ref d);
                        BaseData[i].SensorTemperature = TByteArray.UInt16ConvertSequela(ref d);
                    }
                }
                break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                if (dataattlist.Count > ExtDataUnicodeStringBegOffset + 7)
                {
                    int dataposition = ExtDataUnicodeStringBegOffset;
                    // The text form carries the same four sensors as ID,temperature pairs at
                    // fields 15..22, so the count must exceed 22 (15 + 7).
                    BaseData = new SU1_ExtPositionMsg_TemperatureSensor[4];
                    for (int i = 0; i < 4; i++)
                    {
                        BaseData[i].SensorID = ulong.Parse(dataattlist[dataposition]);
                        // The temperature is parsed as int, so text such as "-5" is accepted.
                        // ulong.Parse for the ID rejects a minus sign and throws.
                        BaseData[i].SensorTemperature = int.Parse(dataattlist[dataposition + 1]);
                        dataposition += 2;
                    }
                }
                break;
            }
        }
        public TU1_ExtendPosData_TemperatureSensor(SU1_ExtPositionMsg_TemperatureSensor[] Data)
        {
            type = ExtendPosDataType.TemperatureSensor;
            BaseData = Data;
        }
        public override string DataToString()
        {
            // Joins each sensor's text with commas, and an empty array gives "". BaseData must not
            // be null, because foreach over null throws NullReferenceException.
            string ResultStr = "";
            foreach (SU1_ExtPositionMsg_TemperatureSensor item in BaseData)
            {
                if (ResultStr != "")
                    ResultStr += ",";
                ResultStr += item.DataToString();
            }
            return ResultStr;
        }
        public SU1_ExtPositionMsg_TemperatureSensor[] DataToStruct()
        {
            return BaseData;
        }
        public override byte[] GetBinary()
        {
            // Loops over BaseData.Length rather than a fixed four. Each field goes through the
            // BinaryWriter.Write overload for its declared type, which is always little-endian,
            // instead of through GetBytesSequela.
            MemoryStream MemStrt = new MemoryStream();
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入TemperatureSensor
            for (int i = 0; i < BaseData.Length; i++)
            {
                BinWriter.Write(BaseData[i].SensorID);
                BinWriter.Write(BaseData[i].SensorTemperature);
            }
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加OBDII_J1979_資訊
     ***/
    public class TU1_ExtendPosData_J1979 : TU1_ExtendPosData
    {
        /// <summary>
        /// Holds one set of engine readings, tagged J1979_300.
        /// </summary>
        private SU1_ExtPositionMsg_J1979 BaseData;
        //Constructor
        public TU1_ExtendPosData_J1979(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1979_300;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                // Nineteen fields in fixed order with no mask: twelve single-byte reads and seven
                // 16-bit reads, 12 + 7 × 2 = 26 bytes in total.
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                BaseData.MILS = TByteArray.ByteConvert(ref d);
                BaseData.CELV = TByteArray.ByteConvert(ref d);
                BaseData.ECT = TByteArray.ByteConvert(ref d);
                BaseData.FP = TByteArray.ByteConvert(ref d);
                BaseData.IMAP = TByteArray.ByteConvert(ref d);
                BaseData.ERPM = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.VS = TByteArray.ByteConvert(ref d);
                BaseData.IAT = TByteArray.ByteConvert(ref d);
                BaseData.MAFAFR = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.TP = TByteArray.ByteConvert(ref d);
                BaseData.RTSES = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.DTWMILO = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.FLI = TByteArray.ByteConvert(ref d);
                BaseData.BP = TByteArray.ByteConvert(ref d);
                BaseData.CMV = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.AAT = TByteArray.ByteConvert(ref d);
                BaseData.APP = TByteArray.ByteConvert(ref d);
                BaseData.TFU = TByteArray.UInt16ConvertSequela(ref d);
                BaseData.OBDO = TByteArray.UInt16ConvertSequela(ref d);
                break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                // Fields 15 through 33 (15 + 18) are needed, nineteen in all, so the count must
                // exceed 33. Otherwise every reading keeps its default.
                if (dataattlist.Count > ExtDataUnicodeStringBegOffset + 18)
                {
                    int dataposition = ExtDataUnicodeStringBegOffset;
                    // The text fields follow the binary order exactly, so dataposition + n matches
                    // the n-th binary field.
                    BaseData.MILS = byte.Parse(dataattlist[dataposition]);
                    BaseData.CELV = byte.Parse(dataattlist[dataposition + 1]);
                    BaseData.ECT = byte.Parse(dataattlist[dataposition + 2]);
                    BaseData.FP = byte.Parse(dataattlist[dataposition + 3]);
                    BaseData.IMAP = byte.Parse(dataattlist[dataposition + 4]);
                    BaseData.ERPM = ushort.Parse(dataattlist[dataposition + 5]);
                    BaseData.VS = byte.Parse(dataattlist[dataposition + 6]);
                    BaseData.IAT = byte.Parse(dataattlist[dataposition + 7]);
                    BaseData.MAFAFR = ushort.Parse(dataattlist[dataposition + 8]);
                    BaseData.TP = byte.Parse(dataattlist[dataposition + 9]);
                    BaseData.RTSES = ushort.Parse(dataattlist[dataposition + 10]);
                    BaseData.DTWMILO = ushort.Parse(dataattlist[dataposition + 11]);
                    BaseData.FLI = byte.Parse(dataattlist[dataposition + 12]);
                    BaseData.BP = byte.Parse(dataattlist[dataposition + 13]);
                    BaseData.CMV = ushort.Parse(dataattlist[dataposition + 14]);
                    BaseData.AAT = byte.Parse(dataattlist[dataposition + 15]);
                    BaseData.APP = byte.Parse(dataattlist[dataposition + 16]);
                    BaseData.TFU = ushort.Parse(dataattlist[dataposition + 17]);
                    BaseData.OBDO = ushort.Parse(dataattlist[dataposition + 18]);
                }
                break;
            }
        }
        public TU1_ExtendPosData_J1979(SU1_ExtPositionMsg_J1979 J1979)
        {
            type = ExtendPosDataType.J1979_300;
            BaseData = J1979;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SU1_ExtPositionMsg_J1979 DataToStruct()
        {
            return BaseData;
        }
        public override byte[] GetBinary()
        {
            MemoryStream MemStrt = new MemoryStream();
            // Writes the same nineteen fields in the same order. Single-byte fields are written
            // directly, and the 16-bit ones go through GetBytesSequela, mirroring ByteConvert and
            // UInt16ConvertSequela on the read side.
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入J1979
            BinWriter.Write(BaseData.MILS);
            BinWriter.Write(BaseData.CELV);
            BinWriter.Write(BaseData.ECT);
            BinWriter.Write(BaseData.FP);
            BinWriter.Write(BaseData.IMAP);
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.ERPM));
            BinWriter.Write(BaseData.VS);
            BinWriter.Write(BaseData.IAT);
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.MAFAFR));
            BinWriter.Write(BaseData.TP);
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.RTSES));
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.DTWMILO));
            BinWriter.Write(BaseData.FLI);
            BinWriter.Write(BaseData.BP);
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.CMV));
            BinWriter.Write(BaseData.AAT);
            BinWriter.Write(BaseData.APP);
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.TFU));
            BinWriter.Write(TByteArray.GetBytesSequela(BaseData.OBDO));
            return MemStrt.ToArray();
        }
    }

    /***
     * 增加OBDII_J1979_DTC資訊
     ***/
    public class TU1_ExtendPosData_J1979_OBDDTC : TU1_ExtendPosData
    {
        /// <summary>
        /// One entry per trouble code. It stays null if the text body is too short.
        /// </summary>
        private SU1_ExtPositionMsg_J1979_OBDDTC[] BaseData;
        //Constructor
        public TU1_ExtendPosData_J1979_OBDDTC(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1979_OBDDTC;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                byte[] d = TByteArray.GetBytes(bodyData, 0, DataLength);
                // The first byte is the code count, followed by that many 16-bit codes. For
                // example, a count of 2 takes 1 + 2 × 2 = 5 bytes, and a count of 0 gives an empty
                // array.
                byte DtcCount = TByteArray.ByteConvert(ref d);
                BaseData = new SU1_ExtPositionMsg_J1979_OBDDTC[DtcCount];
                for (int i = 0; i < DtcCount; i++)
                {
                    BaseData[i].DTC = TByteArray.UInt16ConvertSequela(ref d);
                    // Each raw code is also stored in text form, built by GetTroubleCode.
                    BaseData[i].TroubleCode = GetTroubleCode(BaseData[i].DTC);
                }
                break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                string s1 = System.Text.Encoding.Unicode.GetString(bodyData);
                List<String> dataattlist = TByteArray.divideSring(s1, ",");
                const int ExtDataUnicodeStringBegOffset = 15;
                if (dataattlist.Count > ExtDataUnicodeStringBegOffset)
                {
                    // DtcCount is declared in the tcp section, but a C# switch block is one scope,
                    // so this branch reuses the variable. It is assigned here before any use.
                    DtcCount = byte.Parse(dataattlist[ExtDataUnicodeStringBegOffset]);
                    // The codes sit at indexes 16 through 15 + DtcCount, so Count must exceed 15 +
                    // DtcCount; a count of 3, for example, needs at least 19 fields. Otherwise
                    // BaseData stays null.
                    if (dataattlist.Count > DtcCount + ExtDataUnicodeStringBegOffset)
                    {
                        BaseData = new SU1_ExtPositionMsg_J1979_OBDDTC[DtcCount];
                        for (int i = 0; i < DtcCount; i++)
                        {
                            BaseData[i].DTC = ushort.Parse(dataattlist[ExtDataUnicodeStringBegOffset + 1 + i]);
                            BaseData[i].TroubleCode = GetTroubleCode(BaseData[i].DTC);
                        }
                    }
                }
                break;
            }
        }

        /// <summary>
        /// Builds a five-character code: the top two bits of the high byte pick P, C, B or U, then
        /// come the next two bits and the three remaining nibbles as hex digits.
        /// </summary>
        public static string GetTroubleCode(ushort DTC)
        {
            string TroubleCode = "";
            // BitConverter uses machine byte order, so on a little-endian machine b[0] is the low
            // byte and b[1] the high byte. Example: 0x4A1B gives b[1]=0x4A, whose bits 7-6 are 01
            // ("C"), bits 5-4 are 00 ("0") and low nibble is a; then b[0]=0x1B gives "1" and "b",
            // for "C0a1b".
            byte[] b = BitConverter.GetBytes(DTC);
            if (b.Length == 2)
            {
                switch (TByteArray.GetBitFromValue(b[1], 6, 2))
                {
                    case 0: TroubleCode = "P"; break;
                    case 1: TroubleCode = "C"; break;
                    case 2: TroubleCode = "B"; break;
                    case 3: TroubleCode = "U"; break;
                }
                // ToString("x") gives lowercase hex, so the digit positions show a-f, not A-F.
                TroubleCode += TByteArray.GetBitFromValue(b[1], 4, 2).ToString("x");
                TroubleCode += TByteArray.GetBitFromValue(b[1], 0, 4).ToString("x");
                TroubleCode += TByteArray.GetBitFromValue(b[0], 4, 4).ToString("x");
                TroubleCode += TByteArray.GetBitFromValue(b[0], 0, 4).ToString("x");
            }
            else
                return "";
            return TroubleCode;
        }

        /// <summary>
        /// Wraps an existing array of entries; its length is what DataToString and GetBinary report
        /// as the count.
        /// </summary>
        public TU1_ExtendPosData_J1979_OBDDTC(SU1_ExtPositionMsg_J1979_OBDDTC[] OBDDTC)
        {
            type = ExtendPosDataType.J1979_OBDDTC;
            BaseData = OBDDTC;
        }
        public override string DataToString()
        {
            // The entry count comes first, then each entry, separated by commas; two entries, for
            // example, give "2,first,second". A null BaseData throws.
            string ret = BaseData.Length.ToString();
            for (int i = 0; i < BaseData.Length; i++)
            {
                ret += ",";
                ret += BaseData[i].DataToString();
            }
            return ret;
        }
        public SU1_ExtPositionMsg_J1979_OBDDTC[] DataToStruct()
        {
            return BaseData;
        }
        public override byte[] GetBinary()
        {
            MemoryStream MemStrt = new MemoryStream();
            BinaryWriter BinWriter = new BinaryWriter(MemStrt);
            //一開始寫入J1979_OBDDTC
            BinWriter.Write(Convert.ToByte(BaseData.Length));
            for (int i = 0; i < BaseData.Length; i++)
            {
                BinWriter.Write(TByteArray.GetBytesSequela(BaseData[i].DTC));
            }
            return MemStrt.ToArray();
        }
    }
}
