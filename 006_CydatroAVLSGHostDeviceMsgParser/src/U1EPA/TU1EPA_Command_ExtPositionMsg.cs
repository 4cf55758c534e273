/*
 * Turns one kind of extended position record into a typed set of values and back into bytes, with
 * one class per record kind. Each class's byte-array constructor decodes the body as ASCII, splits
 * it at commas and, only when the list is long enough, parses fields from fixed positions that
 * start at index 15. A shorter list leaves every field unset and raises no error. The second
 * constructor wraps values that are already built. DataToString defers to the stored values, and
 * GetBinary writes them with a BinaryWriter in a fixed order, in some classes with zero filler
 * between them, so that write order is the binary layout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using ByteStr = Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ExtendPosData_Idle : TU1EPA_ExtendPosData
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_ExtPositionMsg_Idle BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_ExtendPosData_Idle(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            // Every constructor of every class here sets type, so it matches the subclass
            // whichever constructor built the object.
            type = ExtendPosDataType.Idle;

            // Each byte is decoded as ASCII, and .NET turns bytes above 127 into '?'. A non-ASCII
            // body therefore gives text that fails to parse, rather than text that is quietly
            // misread.
            string str = System.Text.Encoding.ASCII.GetString(bodyData);
            // The fixed indices below are positions in this comma-separated list, so one extra
            // field earlier in the text shifts every value read here by one.
            List<string> values = ByteStr.TByteArray.divideSring(str, ",");
            // Count > 15 guarantees that index 15 exists, which means at least 16 values.
            // Positions 0 to 14 are not read by this class. With fewer values, IdleDuration keeps
            // its default and nothing is thrown.
            if (values.Count > 15)
            {
                // UInt16.Parse throws on empty or non-numeric text and on values above 65535. For
                // example, "70000" raises OverflowException, and the exception leaves the
                // constructor, so no object is created.
                BaseData.IdleDuration = UInt16.Parse(values[15]);
            }
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="PowerAlert"></param>
        public TU1EPA_ExtendPosData_Idle(SU1EPA_ExtPositionMsg_Idle PowerAlert)
        {
            type = ExtendPosDataType.Idle;
            // Wraps an already-built value set without parsing. GetBinary and DataToString then
            // work from it exactly as they would after a parse.
            BaseData = PowerAlert;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            // The text form comes entirely from the stored values' own DataToString, so formatting
            // changes belong there.
            return BaseData.DataToString();
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_ExtPositionMsg_Idle DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override byte[] GetBinary()
        {
            // ToArray copies exactly what was written, so the result length is the sum of the
            // written field widths and nothing more.
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter w = new System.IO.BinaryWriter(ms);
            // BinaryWriter writes IdleDuration little-endian at the width of its declared type.
            // This one value is the whole binary form.
            w.Write(BaseData.IdleDuration);

            return ms.ToArray();
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ExtendPosData_J1979 : TU1EPA_ExtendPosData
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_ExtPositionMsg_J1979 BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_ExtendPosData_J1979(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.J1979;


            string str = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> values = ByteStr.TByteArray.divideSring(str, ",");
            // Count > 33 needs at least 34 values. Indices 15 through 33 are then read in order,
            // one per field: Byte.Parse accepts 0 to 255 and UInt16.Parse accepts 0 to 65535.
            if (values.Count > 33)
            {
                // Each Parse here throws on bad text. A failure partway leaves the earlier fields
                // set, but the exception escapes the constructor, so no half-filled object reaches
                // the caller.
                BaseData.MILS = Byte.Parse(values[15]);
                BaseData.CELV = Byte.Parse(values[16]);
                BaseData.ECT = Byte.Parse(values[17]);
                BaseData.FP = Byte.Parse(values[18]);
                BaseData.IMAP = Byte.Parse(values[19]);
                BaseData.ERPM = UInt16.Parse(values[20]);
                BaseData.VS = Byte.Parse(values[21]);
                BaseData.IAT = Byte.Parse(values[22]);
                BaseData.MAFAFR = UInt16.Parse(values[23]);
                BaseData.TP = Byte.Parse(values[24]);
                BaseData.RTSES = UInt16.Parse(values[25]);
                BaseData.DTWMILO = UInt16.Parse(values[26]);
                BaseData.FLI = Byte.Parse(values[27]);
                BaseData.BP = Byte.Parse(values[28]);
                BaseData.CMV = UInt16.Parse(values[29]);
                BaseData.AAT = Byte.Parse(values[30]);
                BaseData.APP = Byte.Parse(values[31]);
                BaseData.TFU = UInt16.Parse(values[32]);
                BaseData.OBDO = UInt16.Parse(values[33]);
            }
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="J1979"></param>
        public TU1EPA_ExtendPosData_J1979(SU1EPA_ExtPositionMsg_J1979 J1979)
        {
            type = ExtendPosDataType.J1979;
            BaseData = J1979;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_ExtPositionMsg_J1979 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter w = new System.IO.BinaryWriter(ms);
            // Fields go out in the same order as their text positions 15 to 33, with no filler.
            // The byte layout is defined only by this order and by each field's declared width.
            w.Write(BaseData.MILS);
            w.Write(BaseData.CELV);
            w.Write(BaseData.ECT);
            w.Write(BaseData.FP);
            w.Write(BaseData.IMAP);
            w.Write(BaseData.ERPM);
            w.Write(BaseData.VS);
            w.Write(BaseData.IAT);
            w.Write(BaseData.MAFAFR);
            w.Write(BaseData.TP);
            w.Write(BaseData.RTSES);
            w.Write(BaseData.DTWMILO);
            w.Write(BaseData.FLI);
            w.Write(BaseData.BP);
            w.Write(BaseData.CMV);
            w.Write(BaseData.AAT);
            w.Write(BaseData.APP);
            w.Write(BaseData.TFU);
            w.Write(BaseData.OBDO);
            return ms.ToArray();
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ExtendPosData_J1939_301 : TU1EPA_ExtendPosData
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_ExtPositionMsg_J1939_301 BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_ExtendPosData_J1939_301(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.J1939_301;

            string str = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> values = ByteStr.TByteArray.divideSring(str, ",");
            // Count > 25 needs at least 26 values. Indices 15 to 25 map one-to-one onto the eleven
            // fields below, each parsed as Byte, UInt16 or UInt32.
            if (values.Count > 25)
            {
                BaseData.APP1 = Byte.Parse(values[15]);
                BaseData.FL = Byte.Parse(values[16]);
                BaseData.ETBP = Byte.Parse(values[17]);
                BaseData.ECT = Byte.Parse(values[18]);
                BaseData.EOT1 = UInt16.Parse(values[19]);
                BaseData.EFR = UInt16.Parse(values[20]);
                BaseData.ES = UInt16.Parse(values[21]);
                BaseData.AW = UInt16.Parse(values[22]);
                // HRTVD and ADTC are parsed as UInt32, so they accept values up to 4294967295.
                // Larger text throws OverflowException.
                BaseData.HRTVD = UInt32.Parse(values[23]);
                BaseData.TVS = UInt16.Parse(values[24]);
                BaseData.ADTC = UInt32.Parse(values[25]);
            }
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Data"></param>
        public TU1EPA_ExtendPosData_J1939_301(SU1EPA_ExtPositionMsg_J1939_301 Data)
        {
            type = ExtendPosDataType.J1939_301;
            BaseData = Data;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_ExtPositionMsg_J1939_301 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter w = new System.IO.BinaryWriter(ms);
            // The eleven values are written in parse order and back to back, with nothing between
            // them.
            w.Write(BaseData.APP1);
            w.Write(BaseData.FL);
            w.Write(BaseData.ETBP);
            w.Write(BaseData.ECT);
            w.Write(BaseData.EOT1);
            w.Write(BaseData.EFR);
            w.Write(BaseData.ES);
            w.Write(BaseData.AW);
            w.Write(BaseData.HRTVD);
            w.Write(BaseData.TVS);
            w.Write(BaseData.ADTC);

            return ms.ToArray();
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ExtendPosData_J1939_302 : TU1EPA_ExtendPosData
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_ExtPositionMsg_J1939_302 BaseData;
        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_ExtendPosData_J1939_302(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.J1939_302;
            string str = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> values = ByteStr.TByteArray.divideSring(str, ",");
            // Count > 19 needs 20 values, but only indices 15, 16, 18 and 19 are read. Index 17 is
            // skipped, so its text is never checked and may hold anything.
            if (values.Count > 19)
            {
                BaseData.APP1 = Byte.Parse(values[15]);
                BaseData.ES = UInt16.Parse(values[16]);
                BaseData.BPP = Byte.Parse(values[18]);
                BaseData.ALBA = Byte.Parse(values[19]);
            }
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Data"></param>
        public TU1EPA_ExtendPosData_J1939_302(SU1EPA_ExtPositionMsg_J1939_302 Data)
        {
            type = ExtendPosDataType.J1939_302;
            BaseData = Data;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_ExtPositionMsg_J1939_302 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter w = new System.IO.BinaryWriter(ms);
            // Only the four parsed fields are written, back to back. Nothing in the binary form
            // corresponds to text position 17.
            w.Write(BaseData.APP1);
            w.Write(BaseData.ES);
            w.Write(BaseData.BPP);
            w.Write(BaseData.ALBA);

            return ms.ToArray();
        }

    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ExtendPosData_J1939_303 : TU1EPA_ExtendPosData
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_ExtPositionMsg_J1939_303 BaseData;
        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_ExtendPosData_J1939_303(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.J1939_303;

            string str = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> values = ByteStr.TByteArray.divideSring(str, ",");
            // Count > 24 needs 25 values. Indices 16, 17 and 20 to 24 are read, while 15, 18 and
            // 19 are skipped.
            if (values.Count > 24)
            {
                BaseData.HRTVD = UInt32.Parse(values[16]);
                BaseData.PAOTAP = Byte.Parse(values[17]);
                BaseData.Tachograph = UInt32.Parse(values[20]);
                BaseData.TVS = UInt16.Parse(values[21]);
                BaseData.DC1 = Byte.Parse(values[22]);
                BaseData.FSII = Byte.Parse(values[23]);
                // DC2 is parsed as UInt64, the widest type in this file, so it accepts any
                // non-negative value up to 18446744073709551615.
                BaseData.DC2 = UInt64.Parse(values[24]);
            }
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Data"></param>
        public TU1EPA_ExtendPosData_J1939_303(SU1EPA_ExtPositionMsg_J1939_303 Data)
        {
            type = ExtendPosDataType.J1939_303;
            BaseData = Data;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_ExtPositionMsg_J1939_303 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter w = new System.IO.BinaryWriter(ms);
            // A (UInt16)0 is written as two zero bytes, opening the record. They come from no
            // field of BaseData, so every output starts with these zeros whatever was parsed.
            w.Write((UInt16)0);
            w.Write(BaseData.HRTVD);
            w.Write(BaseData.PAOTAP);
            // A second two-byte zero filler sits between PAOTAP and Tachograph. Removing either
            // filler shifts every later field by 2 bytes.
            w.Write((UInt16)0);
            w.Write(BaseData.Tachograph);
            w.Write(BaseData.TVS);
            w.Write(BaseData.DC1);
            w.Write(BaseData.FSII);
            w.Write(BaseData.DC2);
            return ms.ToArray();
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ExtendPosData_J1939_304 : TU1EPA_ExtendPosData
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_ExtPositionMsg_J1939_304 BaseData;
        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_ExtendPosData_J1939_304(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.J1939_304;

            string str = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> values = ByteStr.TByteArray.divideSring(str, ",");
            // Count > 20 needs 21 values. Indices 15, 16 and 18 to 20 are read, and index 17 is
            // skipped.
            if (values.Count > 20)
            {
                BaseData.ECT = Byte.Parse(values[15]);
                BaseData.EOT1 = UInt16.Parse(values[16]);
                BaseData.ETHOO = UInt32.Parse(values[18]);
                BaseData.ETFU = UInt32.Parse(values[19]);
                BaseData.AW = UInt16.Parse(values[20]);
            }
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Data"></param>
        public TU1EPA_ExtendPosData_J1939_304(SU1EPA_ExtPositionMsg_J1939_304 Data)
        {
            type = ExtendPosDataType.J1939_304;
            BaseData = Data;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_ExtPositionMsg_J1939_304 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter w = new System.IO.BinaryWriter(ms);
            w.Write(BaseData.ECT);
            w.Write(BaseData.EOT1);
            // Nine zero bytes sit between EOT1 and ETHOO in every output, whatever the parsed
            // data. Dropping them would move ETHOO, ETFU and AW 9 bytes earlier.
            w.Write(new byte[9]);
            w.Write(BaseData.ETHOO);
            w.Write(BaseData.ETFU);
            w.Write(BaseData.AW);
            return ms.ToArray();
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ExtendPosData_J1939_305 : TU1EPA_ExtendPosData
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_ExtPositionMsg_J1939_305 BaseData;
        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="bodyData"></param>
        public TU1EPA_ExtendPosData_J1939_305(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            type = ExtendPosDataType.J1939_305;

            string str = System.Text.Encoding.ASCII.GetString(bodyData);
            List<string> values = ByteStr.TByteArray.divideSring(str, ",");
            // Count > 22 needs 23 values. Indices 15 to 22 fill the eight fields in order.
            if (values.Count > 22)
            {
                BaseData.PBS = Byte.Parse(values[15]);
                BaseData.FL = Byte.Parse(values[16]);
                BaseData.ETBP = Byte.Parse(values[17]);
                BaseData.EIM1T = Byte.Parse(values[18]);
                BaseData.EFR = UInt16.Parse(values[19]);
                BaseData.EIFE = UInt16.Parse(values[20]);
                BaseData.PS = Byte.Parse(values[21]);
                BaseData.CC = Byte.Parse(values[22]);
            }
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Data"></param>
        public TU1EPA_ExtendPosData_J1939_305(SU1EPA_ExtPositionMsg_J1939_305 Data)
        {
            type = ExtendPosDataType.J1939_305;
            BaseData = Data;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_ExtPositionMsg_J1939_305 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override byte[] GetBinary()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter w = new System.IO.BinaryWriter(ms);
            // The eight values are written in parse order with no filler, mirroring the
            // constructor.
            w.Write(BaseData.PBS);
            w.Write(BaseData.FL);
            w.Write(BaseData.ETBP);
            w.Write(BaseData.EIM1T);
            w.Write(BaseData.EFR);
            w.Write(BaseData.EIFE);
            w.Write(BaseData.PS);
            w.Write(BaseData.CC);
            return ms.ToArray();
        }
    }

}
