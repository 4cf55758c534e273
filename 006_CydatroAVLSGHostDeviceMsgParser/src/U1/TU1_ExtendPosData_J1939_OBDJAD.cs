/*
 * Decodes the vehicle-bus extension blocks of a position report into typed records and encodes
 * them back to bytes, with one class per block kind, each deriving from TU1_ExtendPosData. Each
 * class keeps its values in a private BaseData record and sets the inherited type tag in both of
 * its constructors. The message constructor chooses a decoder from msginfo.ConnectionType. TCP and
 * UDP bodies are binary and are read field by field from the front of a DataLength-byte slice. SMS
 * and console bodies are UTF-16 text split on commas, with this block's values starting at index
 * 15. The record constructor wraps values built elsewhere, and GetBinary writes the record's
 * fields with a BinaryWriter in the order the binary path reads them.
 */
using System;
using System.Text;
using System.IO;
using Cydatro.AVLS.GHost.Utility.ByteStr;
 
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
   /// <summary>
   /// V10规范位置信息汇报中扩展部分：
   /// 加速踏板开度信息扩展
   /// </summary>
   public class TU1_ExtendPosData_J1939_OBDJAD : TU1_ExtendPosData
   {
        /// <summary>
       /// 扩展位置数据：J1939的OBD加速踏板开度
        /// </summary>
        private SU1_ExtPositionMsg_J1939_OBDJAD BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1939_OBDJAD构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1939_OBDJAD(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            // The type tag is assigned before any parsing. It is therefore set even when the
            // connection type matches no branch below and the record keeps its defaults.
            this.type = ExtendPosDataType.J1939_OBDJAD;

            // Binary and text bodies are told apart only by msginfo.ConnectionType; the bytes
            // themselves are not inspected. A connection type other than tcp, udp, sms or console
            // matches no case: no error is raised and BaseData keeps its default values.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // Acceleration is the only value in this block. It comes from the first two
                    // bytes of the slice, read by the 16-bit helper, and any later bytes in the
                    // slice are not looked at.
                    BaseData.Acceleration = TByteArray.UInt16ConvertSequela(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    // Encoding.Unicode is UTF-16 little-endian, so the text path expects two bytes
                    // per character. The whole bodyData array is decoded here, and DataLength is
                    // not applied on this path.
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    // The list indexes used below count from the start of this split result. The
                    // first 15 entries, indexes 0 to 14, come ahead of this block's values.
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // This block's single value sits at index 15, so the list needs at least 16
                    // entries. With a shorter list Acceleration is left untouched. Text that is
                    // not an integer, or that is out of range such as "70000", makes ushort.Parse
                    // throw.
                    if (lstBodySeg.Count > 15)
                    {
                        BaseData.Acceleration = ushort.Parse(lstBodySeg[15]);
                    }
                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1939_OBDJAD构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1939_OBDJAD(SU1_ExtPositionMsg_J1939_OBDJAD Data)
            : base()
        {
            this.type = ExtendPosDataType.J1939_OBDJAD;

            // The record is stored as given, with no parsing or range checks. GetBinary and
            // DataToString later work on exactly these values, and the same holds for the record
            // constructor of every class here.
            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            // Formatting is left entirely to the record's own DataToString; this class adds no
            // prefix or separator of its own.
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1939_OBDJAD结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1939_OBDJAD结构体</returns>
        public SU1_ExtPositionMsg_J1939_OBDJAD DataToStruct()
        {
            return BaseData;
        }
        
        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            // BinaryWriter writes multi-byte integers little-endian. Each Write overload takes its
            // width from the argument's declared type, so the length of the output follows the
            // record's field types.
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.Acceleration);

            // ToArray returns a new array holding every byte written to the stream, whatever the
            // stream's current position.
            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// J1708标准应用参数信息扩展
    /// </summary>
    public class TU1_ExtendPosData_J1708_308 : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708参数信息：标准应用参数
        /// </summary>
        private SU1_ExtPositionMsg_J1708_308 BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_308构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_308(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_308;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // Fields are taken from the front of needbytes in wire order, and each helper
                    // receives the array by ref so the next call starts at the next field. The
                    // layout is 2 bytes RS, 1 CCS, 1 BSS, 1 PAPP, 4 TFU, 1 FL, 2 ES, 1 EOP, 1 TP,
                    // 2 CW and 4 TEH, 20 bytes in all. Moving one line shifts every field after
                    // it.
                    BaseData.RS = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.CCS = TByteArray.ByteConvert(ref needbytes);
                    BaseData.BSS = TByteArray.ByteConvert(ref needbytes);
                    BaseData.PAPP = TByteArray.ByteConvert(ref needbytes);
                    BaseData.TFU = TByteArray.UInt32ConvertSequela(ref needbytes);
                    BaseData.FL = TByteArray.ByteConvert(ref needbytes);
                    BaseData.ES = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.EOP = TByteArray.ByteConvert(ref needbytes);
                    BaseData.TP = TByteArray.ByteConvert(ref needbytes);
                    BaseData.CW = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.TEH = TByteArray.UInt32ConvertSequela(ref needbytes);

                    #endregion
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // Eleven values occupy indexes 15 through 25, so Count must exceed 25. With
                    // fewer entries nothing is parsed and every field keeps its default. The text
                    // values come in the same order as the binary ones.
                    if (lstBodySeg.Count > 25)
                    {
                        // Each Parse throws on text that is not a plain integer or is out of range
                        // for its type, for example "256" for a byte field. One bad entry
                        // therefore makes the whole constructor fail.
                        BaseData.RS = ushort.Parse(lstBodySeg[15]);
                        BaseData.CCS = byte.Parse(lstBodySeg[16]);
                        BaseData.BSS = byte.Parse(lstBodySeg[17]);
                        BaseData.PAPP = byte.Parse(lstBodySeg[18]);
                        BaseData.TFU = uint.Parse(lstBodySeg[19]);
                        BaseData.FL = byte.Parse(lstBodySeg[20]);
                        BaseData.ES = ushort.Parse(lstBodySeg[21]);
                        BaseData.EOP = byte.Parse(lstBodySeg[22]);
                        BaseData.TP = byte.Parse(lstBodySeg[23]);
                        BaseData.CW = ushort.Parse(lstBodySeg[24]);
                        BaseData.TEH = uint.Parse(lstBodySeg[25]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_308构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_308(SU1_ExtPositionMsg_J1708_308 Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_308;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_308结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_308结构体</returns>
        public SU1_ExtPositionMsg_J1708_308 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            // Fields are written in the same order the binary constructor reads them. The width of
            // each value is that of the field's declared type.
            br.Write(BaseData.RS);
            br.Write(BaseData.CCS);
            br.Write(BaseData.BSS);
            br.Write(BaseData.PAPP);
            br.Write(BaseData.TFU);
            br.Write(BaseData.FL);
            br.Write(BaseData.ES);
            br.Write(BaseData.EOP);
            br.Write(BaseData.TP);
            br.Write(BaseData.CW);
            br.Write(BaseData.TEH);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 车辆VIN等J1708参数信息扩展
    /// </summary>
    public class TU1_ExtendPosData_J1708_309 : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708参数信息：标准应用参数
        /// </summary>
        private SU1_ExtPositionMsg_J1708_309 BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_309构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_309(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_309;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // The VIN is the first 8 bytes, cut from the front of needbytes and decoded as
                    // ASCII. Bytes above 0x7F become '?', and zero bytes stay in the string as NUL
                    // characters. After the cut come PECS (1 byte), AFE and MAF (2 each) and TVD
                    // (4), 17 bytes in all.
                    BaseData.VIN = System.Text.Encoding.ASCII.GetString(TByteArray.CutBytes(ref needbytes, 0, 8));
                    BaseData.PECS = TByteArray.ByteConvert(ref needbytes);
                    BaseData.AFE = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.MAF = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.TVD = TByteArray.UInt32ConvertSequela(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // Five values at indexes 15 to 19 are required, so Count must be at least 20.
                    if (lstBodySeg.Count > 19)
                    {
                        // Unlike the fixed 8 bytes of the binary form, the VIN here is the raw
                        // text between two commas. It has no length check or trimming, so it can
                        // be any length and may contain spaces.
                        BaseData.VIN = lstBodySeg[15];
                        BaseData.PECS = byte.Parse(lstBodySeg[16]);
                        BaseData.AFE = ushort.Parse(lstBodySeg[17]);
                        BaseData.MAF = ushort.Parse(lstBodySeg[18]);
                        BaseData.TVD = uint.Parse(lstBodySeg[19]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_309构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_309(SU1_ExtPositionMsg_J1708_309 Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_309;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_309结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_309结构体</returns>
        public SU1_ExtPositionMsg_J1708_309 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            // BinaryWriter.Write(string) writes a 7-bit-encoded length prefix followed by the
            // UTF-8 bytes. An 8-character ASCII VIN therefore takes 9 bytes here, not the fixed 8
            // the binary constructor reads. A null VIN makes this call throw
            // ArgumentNullException.
            br.Write(BaseData.VIN);
            br.Write(BaseData.PECS);
            br.Write(BaseData.AFE);
            br.Write(BaseData.MAF);
            br.Write(BaseData.TVD);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// J1708扩展应用参数信息扩展
    /// </summary>
    public class TU1_ExtendPosData_J1708_310 : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708参数信息：扩展应用参数
        /// </summary>
        private SU1_ExtPositionMsg_J1708_310 BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_310构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_310(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_310;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // FR takes 2 bytes and TVH takes 4. One byte is then dropped before the ten
                    // single-byte fields, so the binary block is 2 + 4 + 1 + 10 = 17 bytes.
                    BaseData.FR = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.TVH = TByteArray.UInt32ConvertSequela(ref needbytes);

                    // The returned byte is not kept. This call only moves needbytes past one byte
                    // so that PEL lines up with its wire position; without it, every later field
                    // would shift by one.
                    TByteArray.CutBytes(ref needbytes, 0, 1);

                    BaseData.PEL = TByteArray.ByteConvert(ref needbytes);
                    BaseData.ECT = TByteArray.ByteConvert(ref needbytes);
                    BaseData.BP2 = TByteArray.ByteConvert(ref needbytes);
                    BaseData.IMT = TByteArray.ByteConvert(ref needbytes);
                    BaseData.ACS = TByteArray.ByteConvert(ref needbytes);
                    BaseData.PBSS = TByteArray.ByteConvert(ref needbytes);
                    BaseData.BAP = TByteArray.ByteConvert(ref needbytes);
                    BaseData.BPP = TByteArray.ByteConvert(ref needbytes);
                    BaseData.BSP = TByteArray.ByteConvert(ref needbytes);
                    BaseData.RSLS = TByteArray.ByteConvert(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // Twelve values at indexes 15 to 26 are needed. The text form has no entry for
                    // the byte skipped in binary, so PEL comes directly after TVH, at index 17.
                    if (lstBodySeg.Count > 26)
                    {
                        BaseData.FR = ushort.Parse(lstBodySeg[15]);
                        BaseData.TVH = uint.Parse(lstBodySeg[16]);
                        BaseData.PEL = byte.Parse(lstBodySeg[17]);
                        BaseData.ECT = byte.Parse(lstBodySeg[18]);
                        BaseData.BP2 = byte.Parse(lstBodySeg[19]);
                        BaseData.IMT = byte.Parse(lstBodySeg[20]);
                        BaseData.ACS = byte.Parse(lstBodySeg[21]);
                        BaseData.PBSS = byte.Parse(lstBodySeg[22]);
                        BaseData.BAP = byte.Parse(lstBodySeg[23]);
                        BaseData.BPP = byte.Parse(lstBodySeg[24]);
                        BaseData.BSP = byte.Parse(lstBodySeg[25]);
                        BaseData.RSLS = byte.Parse(lstBodySeg[26]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_310构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_310(SU1_ExtPositionMsg_J1708_310 Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_310;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_310结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_310结构体</returns>
        public SU1_ExtPositionMsg_J1708_310 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            // Nothing is written for the byte the binary constructor skips, so TVH is followed
            // directly by PEL in this output.
            br.Write(BaseData.FR);
            br.Write(BaseData.TVH);
            br.Write(BaseData.PEL);
            br.Write(BaseData.ECT);
            br.Write(BaseData.BP2);
            br.Write(BaseData.IMT);
            br.Write(BaseData.ACS);
            br.Write(BaseData.PBSS);
            br.Write(BaseData.BAP);
            br.Write(BaseData.BPP);
            br.Write(BaseData.BSP);
            br.Write(BaseData.RSLS);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// OBD故障码
    /// </summary>
    public class TU1_ExtendPosData_J1708_OBDDTC : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708 OBD故障码
        /// </summary>
        private SU1_ExtPositionMsg_J1708_OBDDTC BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDDTC构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_OBDDTC(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDDTC;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // The first byte is the count N of trouble codes. The array is sized to N and
                    // filled with N 16-bit codes, so the block is 1 + 2N bytes. For N = 3 the
                    // codes start at offsets 1, 3 and 5. For N = 0 the array is empty and nothing
                    // more is read.
                    BaseData.NumberOfDTC = TByteArray.ByteConvert(ref needbytes);
                    BaseData.DTCs = new uint[BaseData.NumberOfDTC];
                    for (int i = 0; i < BaseData.NumberOfDTC; i++)
                    {
                        // Each 16-bit code is widened into a uint element, so its upper 16 bits
                        // are zero.
                        BaseData.DTCs[i] = TByteArray.UInt16ConvertSequela(ref needbytes);
                    }

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // Index 15 holds N, and the codes follow at indexes 16 through 15 + N.
                    if (lstBodySeg.Count > 15)
                    {
                        BaseData.NumberOfDTC = byte.Parse(lstBodySeg[15]);

                        // The array is allocated before the second length check. When the list is
                        // too short for N codes, DTCs still has N elements, all zero, rather than
                        // being null. With N = 2 the list needs at least 18 entries for the codes
                        // to be read.
                        BaseData.DTCs = new uint[BaseData.NumberOfDTC];
                        if (lstBodySeg.Count > 15 + BaseData.NumberOfDTC)
                        {
                            for (int i = 0; i < BaseData.NumberOfDTC; i++)
                            {
                                // Codes are parsed as ushort, so text above 65535 throws
                                // OverflowException even though the array elements are uint.
                                BaseData.DTCs[i] = ushort.Parse(lstBodySeg[16 + i]);
                            }
                        }
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDDTC构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_OBDDTC(SU1_ExtPositionMsg_J1708_OBDDTC Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDDTC;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_OBDDTC结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_OBDDTC结构体</returns>
        public SU1_ExtPositionMsg_J1708_OBDDTC DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            // The count is written from the NumberOfDTC field, not from DTCs.Length, and its width
            // follows that field's type. A record whose array length differs from its count is
            // written as it stands.
            br.Write(BaseData.NumberOfDTC);
            // DTCs can be null in a record passed to the record constructor; in that case only the
            // count is written.
            if (BaseData.DTCs != null)
            {
                foreach (uint dtc in BaseData.DTCs)
                {
                    // Each code goes out as a 4-byte uint, while the binary constructor reads 2
                    // bytes per code. For N codes, this section holds 4N bytes after the count.
                    br.Write(dtc);
                }
            }
            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 发动机转速
    /// </summary>
    public class TU1_ExtendPosData_J1708_OBDRPM : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708 OBD发动机转速
        /// </summary>
        private SU1_ExtPositionMsg_J1708_OBDRPM BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDRPM构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_OBDRPM(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDRPM;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // The whole block is a single 16-bit RPM value taken from the front of the
                    // slice.
                    BaseData.RPM = TByteArray.UInt16ConvertSequela(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // Only index 15 is read, so a list of 16 or more entries is enough. Otherwise
                    // RPM keeps its default.
                    if (lstBodySeg.Count > 15)
                    {
                        BaseData.RPM = ushort.Parse(lstBodySeg[15]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDRPM构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_OBDRPM(SU1_ExtPositionMsg_J1708_OBDRPM Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDRPM;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_OBDRPM结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_OBDRPM结构体</returns>
        public SU1_ExtPositionMsg_J1708_OBDRPM DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.RPM);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 发动机冷却液温度
    /// </summary>
    public class TU1_ExtendPosData_J1708_OBDECT : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708 OBD发动机冷却液温度
        /// </summary>
        private SU1_ExtPositionMsg_J1708_OBDECT BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDECT构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_OBDECT(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDECT;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // The temperature is one raw byte, 0 to 255, stored unchanged; this class
                    // applies no offset or scale.
                    BaseData.temperature = TByteArray.ByteConvert(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    if (lstBodySeg.Count > 15)
                    {
                        // byte.Parse throws on negative text such as "-5" and on values above 255.
                        // The text path therefore accepts only the same 0 to 255 range as the
                        // binary byte.
                        BaseData.temperature = byte.Parse(lstBodySeg[15]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDECT构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_OBDECT(SU1_ExtPositionMsg_J1708_OBDECT Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDECT;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_OBDECT结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_OBDECT结构体</returns>
        public SU1_ExtPositionMsg_J1708_OBDECT DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.temperature);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 发动机油门/CNG开度
    /// </summary>
    public class TU1_ExtendPosData_J1708_OBDPDL : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708 OBD踏板开度
        /// </summary>
        private SU1_ExtPositionMsg_J1708_OBDPDL BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDPDL构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_OBDPDL(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDPDL;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // One byte holds the pedal position exactly as received, with no scaling in
                    // this class.
                    BaseData.PedalPosition = TByteArray.ByteConvert(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // As in the other single-value blocks, one entry at index 15 is enough. A
                    // shorter list leaves PedalPosition at its default.
                    if (lstBodySeg.Count > 15)
                    {
                        BaseData.PedalPosition = byte.Parse(lstBodySeg[15]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDPDL构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_OBDPDL(SU1_ExtPositionMsg_J1708_OBDPDL Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDPDL;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_OBDPDL结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_OBDPDL结构体</returns>
        public SU1_ExtPositionMsg_J1708_OBDPDL DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.PedalPosition);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 发动机负荷
    /// </summary>
    public class TU1_ExtendPosData_J1708_OBDLFL : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708 OBD发动机负荷
        /// </summary>
        private SU1_ExtPositionMsg_J1708_OBDLFL BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDLFL构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_OBDLFL(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDLFL;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // The block's single byte is stored in the record's FuelLevel field, and
                    // GetBinary writes that same field back.
                    BaseData.FuelLevel = TByteArray.ByteConvert(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    if (lstBodySeg.Count > 15)
                    {
                        BaseData.FuelLevel = byte.Parse(lstBodySeg[15]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDLFL构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_OBDLFL(SU1_ExtPositionMsg_J1708_OBDLFL Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDLFL;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_OBDLFL结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_OBDLFL结构体</returns>
        public SU1_ExtPositionMsg_J1708_OBDLFL DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.FuelLevel);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 平均油耗
    /// </summary>
    public class TU1_ExtendPosData_J1708_OBDAFE : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708 OBD平均油耗
        /// </summary>
        private SU1_ExtPositionMsg_J1708_OBDAFE BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDAFE构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_OBDAFE(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDAFE;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // Two bytes, read with the same 16-bit helper as the other word-sized fields
                    // in this file.
                    BaseData.AverageFuelEconomy = TByteArray.UInt16ConvertSequela(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    if (lstBodySeg.Count > 15)
                    {
                        // ushort.Parse accepts integers only, so text with a decimal point such as
                        // "12.5" throws FormatException.
                        BaseData.AverageFuelEconomy = ushort.Parse(lstBodySeg[15]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDAFE构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_OBDAFE(SU1_ExtPositionMsg_J1708_OBDAFE Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDAFE;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_OBDAFE结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_OBDAFE结构体</returns>
        public SU1_ExtPositionMsg_J1708_OBDAFE DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.AverageFuelEconomy);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 总油耗
    /// </summary>
    public class TU1_ExtendPosData_J1708_OBDTFU : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：J1708 OBD总油耗
        /// </summary>
        private SU1_ExtPositionMsg_J1708_OBDTFU BaseData;

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDTFU构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_J1708_OBDTFU(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDTFU;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // This block is read as one byte into FuelLevel, the same layout as the OBDLFL
                    // block. GetBinary writes back only that one field.
                    BaseData.FuelLevel = TByteArray.ByteConvert(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    if (lstBodySeg.Count > 15)
                    {
                        BaseData.FuelLevel = byte.Parse(lstBodySeg[15]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_J1708_OBDTFU构造函数
        /// </summary>
        /// <param name="Data">扩展数据结构体</param>
        public TU1_ExtendPosData_J1708_OBDTFU(SU1_ExtPositionMsg_J1708_OBDTFU Data)
            : base()
        {
            this.type = ExtendPosDataType.J1708_OBDTFU;

            BaseData = Data;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_J1708_OBDTFU结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_J1708_OBDTFU结构体</returns>
        public SU1_ExtPositionMsg_J1708_OBDTFU DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.FuelLevel);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 外部电压
    /// </summary>
    public class TU1_ExtendPosData_EngineAlert : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：外部电压
        /// </summary>
        private SU1_ExtPositionMsg_EngineAlert BaseData;

        /// <summary>
        /// TU1_ExtendPosData_EngineAlert构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_EngineAlert(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.EngineAlert;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // The block is a single 16-bit ExtVoltage value.
                    BaseData.ExtVoltage = TByteArray.UInt16ConvertSequela(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    if (lstBodySeg.Count > 15)
                    {
                        // A list shorter than 16 entries leaves ExtVoltage at its default.
                        // Otherwise the entry at index 15 must be an integer from 0 to 65535, or
                        // Parse throws.
                        BaseData.ExtVoltage = ushort.Parse(lstBodySeg[15]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_EngineAlert构造函数
        /// </summary>
        /// <param name="EngineAlert">扩展数据结构体</param>
        public TU1_ExtendPosData_EngineAlert(SU1_ExtPositionMsg_EngineAlert EngineAlert)
            : base()
        {
            this.type = ExtendPosDataType.EngineAlert;

            BaseData = EngineAlert;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_EngineAlert结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_EngineAlert结构体</returns>
        public SU1_ExtPositionMsg_EngineAlert DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            br.Write(BaseData.ExtVoltage);

            return ms.ToArray();
        }
    }

    /// <summary>
    /// V10规范位置信息汇报中扩展部分：
    /// 最大车速、报警期间平均车速、报警持续时间
    /// </summary>
    public class TU1_ExtendPosData_SpeedAlert : TU1_ExtendPosData
    {
        /// <summary>
        /// 扩展位置数据：超速报警
        /// </summary>
        private SU1_ExtPositionMsg_SpeedAlert BaseData;

        /// <summary>
        /// TU1_ExtendPosData_SpeedAlert构造函数
        /// </summary>
        /// <param name="bodyData">消息内容</param>
        /// <param name="DataLength">消息内容长度</param>
        public TU1_ExtendPosData_SpeedAlert(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength) 
            : base()
        {
            this.type = ExtendPosDataType.SpeedAlert;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    #region TCP or UDP
                    //取出需要的消息体部分
                    byte[] needbytes = TByteArray.GetBytes(bodyData, 0, DataLength);

                    // Three consecutive 16-bit values, 6 bytes in all: MaxSpeed at offset 0,
                    // AvgSpeed at 2 and Duration at 4. Reordering these reads shifts the values
                    // among the three fields.
                    BaseData.MaxSpeed = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.AvgSpeed = TByteArray.UInt16ConvertSequela(ref needbytes);
                    BaseData.Duration = TByteArray.UInt16ConvertSequela(ref needbytes);

                    #endregion
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    #region SMS or Console
                    string strMsSegBody = System.Text.Encoding.Unicode.GetString(bodyData);
                    System.Collections.Generic.List<string> lstBodySeg = TByteArray.divideSring(strMsSegBody, ",");

                    // Indexes 15, 16 and 17 are read, so Count must be at least 18. A list of
                    // exactly 17 entries parses nothing and leaves all three at their defaults.
                    if (lstBodySeg.Count > 17)
                    {
                        BaseData.MaxSpeed = ushort.Parse(lstBodySeg[15]);
                        BaseData.AvgSpeed = ushort.Parse(lstBodySeg[16]);
                        BaseData.Duration = ushort.Parse(lstBodySeg[17]);
                    }

                    #endregion
                    break;

            }
        }

        /// <summary>
        /// TU1_ExtendPosData_SpeedAlert构造函数
        /// </summary>
        /// <param name="SpeedAlert">扩展数据结构体</param>
        public TU1_ExtendPosData_SpeedAlert(SU1_ExtPositionMsg_SpeedAlert SpeedAlert)
            : base()
        {
            this.type = ExtendPosDataType.SpeedAlert;

            BaseData = SpeedAlert;
        }

        /// <summary>
        /// 获取扩展位置信息的字符流，以“，”分隔
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 获取SU1_ExtPositionMsg_SpeedAlert结构体
        /// </summary>
        /// <returns>SU1_ExtPositionMsg_SpeedAlert结构体</returns>
        public SU1_ExtPositionMsg_SpeedAlert DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 获取扩展信息的二进制表示
        /// </summary>
        /// <returns>扩展消息的二进制数组</returns>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter br = new BinaryWriter(ms);

            // Written in the same order they are read: MaxSpeed, AvgSpeed, Duration. Each value's
            // width follows its declared field type.
            br.Write(BaseData.MaxSpeed);
            br.Write(BaseData.AvgSpeed);
            br.Write(BaseData.Duration);

            return ms.ToArray();
        }
    }
}
