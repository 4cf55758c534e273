/*
 * Decodes vehicle data blocks carried with a position message and encodes them again, with one
 * class per block kind, each holding its values in a private BaseData record. Each parsing
 * constructor chooses its input form from the message's connection type. TCP and UDP bodies are
 * read as binary fields in a fixed order. SMS and console bodies are read as UTF-16 text split on
 * commas, with values starting at item 15. A second constructor wraps a record that is already
 * filled. GetBinary writes the fields back in the binary read order, while DataToString and
 * DataToStruct pass BaseData on.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// Handles the block with eleven values, APP1 through ADTC; its binary form reads them in a
    /// fixed order and then drops 7 more bytes, and GetBinary stops after ADTC.
    /// </summary>
    public class TU1_ExtendPosData_J1939_301 : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_301 BaseData;

        /// <summary>
        /// Fills BaseData according to msginfo.ConnectionType. A connection type outside the four
        /// cases leaves BaseData at its default values, and so does a text body with too few items.
        /// DataLength limits only the binary path.
        /// </summary>
        public TU1_ExtendPosData_J1939_301(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            // Sets the inherited type tag first, so the block kind is known even when no case
            // below fills BaseData.
            type = ExtendPosDataType.J1939_301;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // Each helper gets the array by ref with no offset, so the order of these
                        // calls decides which bytes land in which field; moving or removing one
                        // call shifts every later field.
                        BaseData.APP1 = TByteArray.ByteConvert(ref bytes);
                        BaseData.FL = TByteArray.ByteConvert(ref bytes);
                        BaseData.ETBP = TByteArray.ByteConvert(ref bytes);                        
                        BaseData.ECT = TByteArray.ByteConvert(ref bytes);
                        // From EOT1 on, the multi-byte Sequela helpers are used; the first four
                        // fields each come from the single-byte ByteConvert.
                        BaseData.EOT1 = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.EFR = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.ES = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.AW = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.HRTVD = TByteArray.UInt32ConvertSequela(ref bytes);
                        BaseData.TVS = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.ADTC = TByteArray.UInt32ConvertSequela(ref bytes);
                        // Drops 7 further bytes after ADTC. No field takes them, and bytes is
                        // local, so the cut has no effect on BaseData.
                        TByteArray.CutBytes(ref bytes, 0, 7);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // Decodes the whole bodyData buffer as UTF-16 little-endian text. DataLength
                    // is not applied here, so any bytes past the message end up in the text.
                    string text = Encoding.Unicode.GetString(bodyData);
                    // Items 0 to 14 are not read by this class; its values start at index 15, one
                    // item per field in the binary order.
                    List<string> list = TByteArray.divideSring(text, ",");
                    // Count > 25 makes sure index 25 exists, so the shortest list accepted has 26
                    // items. A shorter list leaves every field at its default and throws nothing.
                    // Each Parse call can still throw FormatException or OverflowException for
                    // text that is not a number or is out of range, such as "300" for a byte
                    // field.
                    if (list.Count > 25)
                    {
                        BaseData.APP1 = byte.Parse(list[15]);
                        BaseData.FL = byte.Parse(list[16]);
                        BaseData.ETBP = byte.Parse(list[17]);                        
                        BaseData.ECT = byte.Parse(list[18]);
                        BaseData.EOT1 = ushort.Parse(list[19]);
                        BaseData.EFR = ushort.Parse(list[20]);
                        BaseData.ES = ushort.Parse(list[21]);
                        BaseData.AW = ushort.Parse(list[22]);
                        BaseData.HRTVD = uint.Parse(list[23]);
                        BaseData.TVS = ushort.Parse(list[24]);
                        BaseData.ADTC = uint.Parse(list[25]);
                    }
                    break;
            }            
        }

        /// <summary>
        /// Wraps a record the caller has already filled, for building a block that will be written
        /// with GetBinary rather than parsed.
        /// </summary>
        public TU1_ExtendPosData_J1939_301(SU1_ExtPositionMsg_J1939_301 Data)
        {
            type = ExtendPosDataType.J1939_301;
            BaseData = Data;
        }

        public override string DataToString()
        {
            // The text form comes entirely from the record's own DataToString.
            return BaseData.DataToString();            
        }

        /// <summary>
        /// Hands the parsed record to callers that need field values rather than text or bytes.
        /// </summary>
        public SU1_ExtPositionMsg_J1939_301 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// Writes the fields in the same order the binary constructor reads them. BinaryWriter
        /// picks its overload by each field's declared type, so each field's width in the output
        /// follows that type, and multi-byte values come out little-endian.
        /// </summary>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);

            binaryWriter.Write(BaseData.APP1);

            binaryWriter.Write(BaseData.FL);
            binaryWriter.Write(BaseData.ETBP);            
            binaryWriter.Write(BaseData.ECT);
            binaryWriter.Write(BaseData.EOT1);
            binaryWriter.Write(BaseData.EFR);
            binaryWriter.Write(BaseData.ES);
            binaryWriter.Write(BaseData.AW);
            binaryWriter.Write(BaseData.HRTVD);
            binaryWriter.Write(BaseData.TVS);
            binaryWriter.Write(BaseData.ADTC);
            // ToArray returns every byte written, whatever the stream's position.
            return stream.ToArray();
        }
    }

    /// <summary>
    /// Handles the block with APP1, ES, BPP and ALBA; the binary form has no gaps between these
    /// values.
    /// </summary>
    public class TU1_ExtendPosData_J1939_302 : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_302 BaseData;

        public TU1_ExtendPosData_J1939_302(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_302;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // Read order is APP1, ES, BPP, ALBA, and GetBinary writes the same four in
                        // the same order, so the two stay in step only while both lists match.
                        BaseData.APP1 = TByteArray.ByteConvert(ref bytes);
                        BaseData.ES = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.BPP = TByteArray.ByteConvert(ref bytes);
                        BaseData.ALBA = TByteArray.ByteConvert(ref bytes);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    // Count > 19 makes index 19 the last one required, so 20 items is the minimum.
                    // Index 17 is not read in text form, so ES sits at 16 and BPP at 18.
                    if (list.Count > 19)
                    {
                        BaseData.APP1 = byte.Parse(list[15]);
                        BaseData.ES = ushort.Parse(list[16]);
                        BaseData.BPP = byte.Parse(list[18]);
                        BaseData.ALBA = byte.Parse(list[19]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a filled record without parsing, so the block can be written with GetBinary.
        /// </summary>
        public TU1_ExtendPosData_J1939_302(SU1_ExtPositionMsg_J1939_302 Data)
        {
            type = ExtendPosDataType.J1939_302;
            BaseData = Data;
        }

        public override string DataToString()
        {
            // Formatting is done by the record's DataToString.
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_302 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// Gives the same four-field layout the binary constructor reads, with no padding between
        /// fields.
        /// </summary>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            binaryWriter.Write(BaseData.APP1);
            binaryWriter.Write(BaseData.ES);
            binaryWriter.Write(BaseData.BPP);
            binaryWriter.Write(BaseData.ALBA);
            return stream.ToArray();
        }
    }

    /// <summary>
    /// Handles the block with HRTVD, PAOTAP, Tachograph, TVS, DC1, FSII and DC2. Its binary form
    /// has two 2-byte gaps that carry no field.
    /// </summary>
    public class TU1_ExtendPosData_J1939_303 : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_303 BaseData;

        public TU1_ExtendPosData_J1939_303(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_303;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // Skips the first 2 bytes before HRTVD. GetBinary fills this spot with a
                        // zero ushort, so the layout it writes lines up with this one.
                        TByteArray.CutBytes(ref bytes, 0, 2);
                        BaseData.HRTVD = TByteArray.UInt32ConvertSequela(ref bytes);
                        BaseData.PAOTAP = TByteArray.ByteConvert(ref bytes);
                        // Skips 2 more bytes between PAOTAP and Tachograph. The second zero ushort
                        // in GetBinary fills the same spot.
                        TByteArray.CutBytes(ref bytes, 0, 2);
                        BaseData.Tachograph = TByteArray.UInt32ConvertSequela(ref bytes);
                        BaseData.TVS = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.DC1 = TByteArray.ByteConvert(ref bytes);
                        BaseData.FSII = TByteArray.ByteConvert(ref bytes);
                        // DC2 is read last with the 64-bit helper, so it takes the final bytes of
                        // the block.
                        BaseData.DC2 = TByteArray.UInt64ConvertSequela(ref bytes);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    // Count > 24 requires 25 items. Indices 15, 18 and 19 are not read, so the
                    // text fields sit at 16 to 17 and 20 to 24.
                    if (list.Count > 24)
                    {
                        BaseData.HRTVD = uint.Parse(list[16]);
                        BaseData.PAOTAP = byte.Parse(list[17]);
                        BaseData.Tachograph = uint.Parse(list[20]);
                        BaseData.TVS = ushort.Parse(list[21]);
                        BaseData.DC1 = byte.Parse(list[22]);
                        BaseData.FSII = byte.Parse(list[23]);
                        BaseData.DC2 = ulong.Parse(list[24]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a filled record for output; the two padding spots need no field because GetBinary
        /// writes them itself.
        /// </summary>
        public TU1_ExtendPosData_J1939_303(SU1_ExtPositionMsg_J1939_303 Data)
        {
            type = ExtendPosDataType.J1939_303;
            BaseData = Data;
        }

        public override string DataToString()
        {
            // The record's DataToString does the formatting.
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_303 DataToStruct()
        {
            // Returns the record as parsed; the skipped bytes have no field in it.
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            // The literal is a ushort, so exactly 2 zero bytes are written, taking the place of
            // the 2 bytes the binary constructor skips before HRTVD.
            binaryWriter.Write((ushort)0);
            binaryWriter.Write(BaseData.HRTVD);
            binaryWriter.Write(BaseData.PAOTAP);
            // Another 2 zero bytes fill the gap that the constructor skips after PAOTAP.
            binaryWriter.Write((ushort)0);
            binaryWriter.Write(BaseData.Tachograph);
            binaryWriter.Write(BaseData.TVS);
            binaryWriter.Write(BaseData.DC1);
            binaryWriter.Write(BaseData.FSII);
            binaryWriter.Write(BaseData.DC2);            
            return stream.ToArray();
        }
    }

    /// <summary>
    /// Handles the block with ECT, EOT1, ETHOO, ETFU and AW, with a 9-byte gap after EOT1 that
    /// carries no field.
    /// </summary>
    public class TU1_ExtendPosData_J1939_304 : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_304 BaseData;

        public TU1_ExtendPosData_J1939_304(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_304;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        BaseData.ECT = TByteArray.ByteConvert(ref bytes);
                        BaseData.EOT1 = TByteArray.UInt16ConvertSequela(ref bytes);
                        // Skips 9 bytes between EOT1 and ETHOO; GetBinary writes 9 zero bytes in
                        // the same spot.
                        TByteArray.CutBytes(ref bytes, 0, 9);
                        BaseData.ETHOO = TByteArray.UInt32ConvertSequela(ref bytes);
                        BaseData.ETFU = TByteArray.UInt32ConvertSequela(ref bytes);
                        BaseData.AW = TByteArray.UInt16ConvertSequela(ref bytes);
                        
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    // Count > 20 requires 21 items. Index 17 is not read, so ETHOO, ETFU and AW
                    // come from 18, 19 and 20.
                    if (list.Count > 20)
                    {
                        BaseData.ECT = byte.Parse(list[15]);
                        BaseData.EOT1 = ushort.Parse(list[16]);                        
                        BaseData.ETHOO = uint.Parse(list[18]);
                        BaseData.ETFU = uint.Parse(list[19]);
                        BaseData.AW = ushort.Parse(list[20]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a filled record; the 9-byte gap is not part of it and is produced by GetBinary.
        /// </summary>
        public TU1_ExtendPosData_J1939_304(SU1_ExtPositionMsg_J1939_304 Data)
        {
            type = ExtendPosDataType.J1939_304;
            BaseData = Data;
        }

        public override string DataToString()
        {
            // Formatting comes from the record.
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_304 DataToStruct()
        {
            // Returns the stored record with its five fields.
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            binaryWriter.Write(BaseData.ECT);
            binaryWriter.Write(BaseData.EOT1);
            // A new byte[9] is all zeros, and BinaryWriter writes an array's bytes with no length
            // prefix, so exactly 9 zero bytes fill the gap the binary constructor skips.
            binaryWriter.Write(new byte[9]);
            binaryWriter.Write(BaseData.ETHOO);
            binaryWriter.Write(BaseData.ETFU);
            binaryWriter.Write(BaseData.AW);            
            return stream.ToArray();
        }
    }

    /// <summary>
    /// Handles the block with eight values, PBS through CC, which have no gaps in either form.
    /// </summary>
    public class TU1_ExtendPosData_J1939_305 : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_305 BaseData;

        public TU1_ExtendPosData_J1939_305(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_305;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // The order here is the wire order; GetBinary repeats it field for field.
                        BaseData.PBS = TByteArray.ByteConvert(ref bytes);
                        BaseData.FL = TByteArray.ByteConvert(ref bytes);
                        BaseData.ETBP = TByteArray.ByteConvert(ref bytes);
                        BaseData.EIM1T = TByteArray.ByteConvert(ref bytes);
                        BaseData.EFR = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.EIFE = TByteArray.UInt16ConvertSequela(ref bytes);
                        BaseData.PS = TByteArray.ByteConvert(ref bytes);
                        BaseData.CC = TByteArray.ByteConvert(ref bytes);                        
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    // Count > 22 requires 23 items, read from the consecutive indices 15 to 22 in
                    // the same order as the binary fields.
                    if (list.Count > 22)
                    {
                        BaseData.PBS = byte.Parse(list[15]);
                        BaseData.FL = byte.Parse(list[16]);
                        BaseData.ETBP = byte.Parse(list[17]);
                        BaseData.EIM1T = byte.Parse(list[18]);
                        BaseData.EFR = ushort.Parse(list[19]);
                        BaseData.EIFE = ushort.Parse(list[20]);
                        BaseData.PS = byte.Parse(list[21]);
                        BaseData.CC = byte.Parse(list[22]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a filled record for output through GetBinary.
        /// </summary>
        public TU1_ExtendPosData_J1939_305(SU1_ExtPositionMsg_J1939_305 Data)
        {
            type = ExtendPosDataType.J1939_305;
            BaseData = Data;
        }

        public override string DataToString()
        {
            // Text comes from the record's own formatting.
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_305 DataToStruct()
        {
            // Returns the record with all eight values.
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            // Writes the eight fields back to back in read order.
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            binaryWriter.Write(BaseData.PBS);
            binaryWriter.Write(BaseData.FL);
            binaryWriter.Write(BaseData.ETBP);
            binaryWriter.Write(BaseData.EIM1T);
            binaryWriter.Write(BaseData.EFR);
            binaryWriter.Write(BaseData.EIFE);
            binaryWriter.Write(BaseData.PS);
            binaryWriter.Write(BaseData.CC);
            return stream.ToArray();
        }
    }

    /// <summary>
    /// 诊断故障码（DTC's）
    /// </summary>
    public class TU1_ExtendPosData_J1939_OBDDTC : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDDTC BaseData;

        /// <summary>
        /// Reads a count followed by that many 16-bit codes. The DTCs array length always equals
        /// the count this constructor parsed.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDDTC(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_OBDDTC;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // The first value gives how many codes follow, and the array is sized from
                        // it; a count of 0 gives an empty array, and the loop reads nothing.
                        BaseData.NumberOfDTC = TByteArray.ByteConvert(ref bytes);
                        BaseData.DTCs = new ushort[BaseData.NumberOfDTC];
                        // Reads NumberOfDTC codes in sequence; for example, a count of 3 takes
                        // three more 16-bit reads after the count and fills DTCs[0] to DTCs[2].
                        for (int i = 0; i < BaseData.NumberOfDTC ; i++)
                        {
                            BaseData.DTCs[i] = TByteArray.UInt16ConvertSequela(ref bytes);
                        }
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    // Count > 15 only makes sure the count item at index 15 exists; the codes are
                    // checked separately below.
                    if (list.Count > 15)
                    {
                        BaseData.NumberOfDTC = byte.Parse(list[15]);
                        // The array is allocated before the length check, so a list too short for
                        // the codes still gives NumberOfDTC entries, all zero.
                        BaseData.DTCs = new ushort[BaseData.NumberOfDTC];
                        // The list must reach index 15 + NumberOfDTC; for example, a count of 3
                        // needs Count > 18, so the codes come from indices 16, 17 and 18.
                        if (list.Count > 15 + BaseData.NumberOfDTC)
                        {
                            for (int i = 0; i < BaseData.NumberOfDTC; i++)
                            {
                                BaseData.DTCs[i] = ushort.Parse(list[16 + i]);
                            }
                        }
                    }
                    break;
            }  
        }
                

        /// <summary>
        /// Wraps a caller's record; its NumberOfDTC and DTCs are taken as given, with no check that
        /// they agree.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDDTC(SU1_ExtPositionMsg_J1939_OBDDTC Data)
        {
            type = ExtendPosDataType.J1939_OBDDTC;
            BaseData = Data;
        }

        public override string DataToString()
        {
            // Listing the codes is left to the record's DataToString.
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_OBDDTC DataToStruct()
        {
            // Returns the record, including the DTCs array built by the parsing constructor.
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            // The count written is the stored NumberOfDTC, not DTCs.Length, so a record passed to
            // the second constructor must keep the two equal for the output to read back
            // correctly.
            binaryWriter.Write(BaseData.NumberOfDTC);
            // DTCs is not set when no case filled BaseData or the text list stopped before index
            // 15, or when a caller's record leaves it unset; only the count is written then.
            if (BaseData.DTCs != null)
            {
                foreach (ushort item in BaseData.DTCs)
                {
                    binaryWriter.Write(item);
                }
            }
            return stream.ToArray();
        }
    }

    /// <summary>
    /// RPM
    /// </summary>
    public class TU1_ExtendPosData_J1939_OBDRPM : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDRPM BaseData;
        
        /// <summary>
        /// Reads one RPM value: a single 16-bit read in binary form, or the item at index 15 in
        /// text form.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDRPM(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_OBDRPM;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        BaseData.RPM = TByteArray.UInt16ConvertSequela(ref bytes);                        
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    // Count > 15 means index 15 exists, so 16 items is the minimum; the
                    // single-value blocks below use the same guard.
                    if (list.Count > 15)
                    {
                        BaseData.RPM = ushort.Parse(list[15]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a record with RPM already set.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDRPM(SU1_ExtPositionMsg_J1939_OBDRPM Data)
        {
            type = ExtendPosDataType.J1939_OBDRPM;
            BaseData = Data;
        }

        public override string DataToString()
        {
            // The record formats its own value.
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_OBDRPM DataToStruct()
        {
            // Returns the record holding RPM.
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);            
            // Only RPM is written, so the output holds just that one field.
            binaryWriter.Write(BaseData.RPM);
            return stream.ToArray();
        }
    }

    /// <summary>
    /// Engine coolant temperature
    /// </summary>
    public class TU1_ExtendPosData_J1939_OBDECT : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDECT BaseData;

        /// <summary>
        /// Reads one temperature value, a single byte in binary form.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDECT(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_OBDECT;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // Takes the first byte; any later bytes within DataLength are ignored.
                        BaseData.temperature = TByteArray.ByteConvert(ref bytes);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    if (list.Count > 15)
                    {
                        // Values above 255 or below 0 make byte.Parse throw OverflowException.
                        BaseData.temperature = byte.Parse(list[15]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a record with the temperature already set.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDECT(SU1_ExtPositionMsg_J1939_OBDECT Data)
        {
            type = ExtendPosDataType.J1939_OBDECT;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_OBDECT DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            // One field written, matching the single byte read by the binary constructor.
            binaryWriter.Write(BaseData.temperature);
            return stream.ToArray();
        }
    }
    
    /// <summary>
    /// Accelerator pedal position
    /// </summary>
    public class TU1_ExtendPosData_J1939_OBDPDL : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDPDL BaseData;

        /// <summary>
        /// Reads the pedal position as one byte in binary form or from item 15 in text form.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDPDL(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_OBDPDL;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // Only the first byte of the body is used.
                        BaseData.PedalPosition = TByteArray.ByteConvert(ref bytes);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    if (list.Count > 15)
                    {
                        BaseData.PedalPosition = byte.Parse(list[15]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a record with PedalPosition set.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDPDL(SU1_ExtPositionMsg_J1939_OBDPDL Data)
        {
            type = ExtendPosDataType.J1939_OBDPDL;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_OBDPDL DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            // Writes the single PedalPosition field and nothing else.
            binaryWriter.Write(BaseData.PedalPosition);
            return stream.ToArray();
        }
    }


    /// <summary>
    /// Fuel volume
    /// </summary>
    public class TU1_ExtendPosData_J1939_OBDLFL : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDLFL BaseData;

        /// <summary>
        /// Reads one fuel value into FuelLevel, a single byte in binary form.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDLFL(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_OBDLFL;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // Bytes after the first are not read.
                        BaseData.FuelLevel = TByteArray.ByteConvert(ref bytes);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    if (list.Count > 15)
                    {
                        // Text must be an integer from 0 to 255 for byte.Parse to succeed.
                        BaseData.FuelLevel = byte.Parse(list[15]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a record with FuelLevel set.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDLFL(SU1_ExtPositionMsg_J1939_OBDLFL Data)
        {
            type = ExtendPosDataType.J1939_OBDLFL;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_OBDLFL DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();

            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            // The single FuelLevel field makes up the whole output.
            binaryWriter.Write(BaseData.FuelLevel);
            return stream.ToArray();
        }
    }


    /// <summary>
    /// Holds one AverageFuelEconomy value, read with the 16-bit helper in binary form or from item
    /// 15 in text form.
    /// </summary>
    public class TU1_ExtendPosData_J1939_OBDAFE : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDAFE BaseData;

        public TU1_ExtendPosData_J1939_OBDAFE(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_OBDAFE;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // One 16-bit read; any remaining bytes are ignored.
                        BaseData.AverageFuelEconomy = TByteArray.UInt16ConvertSequela(ref bytes);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    if (list.Count > 15)
                    {
                        // ushort.Parse accepts 0 to 65535; anything else throws.
                        BaseData.AverageFuelEconomy = ushort.Parse(list[15]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a record with AverageFuelEconomy set.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDAFE(SU1_ExtPositionMsg_J1939_OBDAFE Data)
        {
            type = ExtendPosDataType.J1939_OBDAFE;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_OBDAFE DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            // Writes the single value, whose width follows its declared type.
            binaryWriter.Write(BaseData.AverageFuelEconomy);
            return stream.ToArray();
        }
    }

    /// <summary>
    /// Total fuel used
    /// </summary>
    public class TU1_ExtendPosData_J1939_OBDTFU : TU1_ExtendPosData
    {
        /// <summary>
        /// 位置信息数据
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDTFU BaseData;

        /// <summary>
        /// Stores its one value in FuelLevel, read with the one-byte helper, which gives the same
        /// layout as the OBDLFL block.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDTFU(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.J1939_OBDTFU;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        //不是Console口，则以字节处理
                        byte[] bytes = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // Only the first byte of the body is read.
                        BaseData.FuelLevel = TByteArray.ByteConvert(ref bytes);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string text = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(text, ",");
                    if (list.Count > 15)
                    {
                        // Item 15 must hold an integer from 0 to 255.
                        BaseData.FuelLevel = byte.Parse(list[15]);
                    }
                    break;
            }
        }

        /// <summary>
        /// Wraps a record with FuelLevel set.
        /// </summary>
        public TU1_ExtendPosData_J1939_OBDTFU(SU1_ExtPositionMsg_J1939_OBDTFU Data)
        {
            type = ExtendPosDataType.J1939_OBDTFU;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SU1_ExtPositionMsg_J1939_OBDTFU DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.IO.BinaryWriter binaryWriter = new System.IO.BinaryWriter(stream);
            // Writes FuelLevel alone, mirroring the single read in the binary constructor.
            binaryWriter.Write(BaseData.FuelLevel);
            return stream.ToArray();
        }
    }
}
