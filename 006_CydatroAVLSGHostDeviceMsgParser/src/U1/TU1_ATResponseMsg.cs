/*
 * Turns U1 replies to AT commands into message objects. MakeResponseMsg reads the body according
 * to the link type and classifies it with GetCommandtype. GetCommandtype looks either for an
 * OK/ERROR result or for a "$KEY=value" line whose key TU1_MsgParse's table knows. MakeResponseMsg
 * then builds the matching subclass, falling back to TU1_ATResponseMsg_None. GetCommandkey and
 * GetCommandValue do the shared text splitting. The two geofence classes parse the value text into
 * SU1_Command_GF structures or into one vertex per LF-separated line.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{

    #region 响应报文基类
    /// <summary>
    /// ATResponseMsg报文基类
    /// </summary>
    public abstract class TU1_ATResponseMsg : TBaseMsg
    {

        #region 属性定义
        /// <summary>
        /// 指令类型属性
        /// </summary>
        protected ECommandType FCommandType = ECommandType.none;
        /// <summary>
        /// 报文体长度
        /// </summary>
        protected ushort FDataLength = 0;
        /// <summary>
        /// 原始报文数据
        /// </summary>
        public byte[] Fmsg;

        /// <summary>
        /// 指令类型读写属性
        /// </summary>
        public ECommandType CommandType
        {
            get { return this.FCommandType; }
            set { this.FCommandType = value; }
        }

        /// <summary>
        /// 报文体长度, 返回或写入
        /// </summary>
        public ushort DataLength
        {
            // Set from the length prefix on TCP/UDP replies. AnalysisMsg adds the header size and
            // two bytes to it to know how far to cut the input. Replies built on the SMS and
            // console paths keep 0.
            get { return this.FDataLength; }
            set { this.FDataLength = value; }
        }

        /// <summary>
        /// 原始报文数据, 只读
        /// </summary>
        public byte[] msg
        {
            // Returns the same array reference the constructor stored, not a copy.
            get { return this.Fmsg; }
        }

        /// <summary>
        /// 解析报文体
        /// </summary>
        protected virtual void AnlysisMsgBody(byte[] data)
        {
        }

        /// <summary>
        /// 基类初始化
        /// </summary>
        protected TU1_ATResponseMsg() { ;}

        /// <summary>
        ///    //反馈消息的AT指令类型
        /// </summary>
        /// <param name="bodyData"></param>
        /// <returns></returns>
        public static ECommandType GetCommandtype(byte[] bodyData)
        {
            // The bytes are turned into a string and split on CR LF with empty pieces dropped.
            // Exactly one line is checked for an OK or ERROR result. Exactly two lines are
            // classified by the key in the second line. Any other line count gives none.
            string strbodyData = TByteArray.ConvertToString(bodyData);
            string[] parts = strbodyData.Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
            // The prefix checks run only for a single line of at least five characters, so a reply
            // that is just "OK" is too short and ends as none.
            if (parts.Length == 1 && parts[0].Length >= 5)
            {
                if (strbodyData.Substring(0, 2).CompareTo("OK") == 0 || strbodyData.Substring(0, 5).CompareTo("ERROR") == 0)
                    return ECommandType.CommandResult;
            }
            if (parts.Length == 2)
            {
                // For "OK\r\n$HB=30", the key "HB" comes from the second line and is upper-cased
                // before the table lookup.
                string cmdkey = TU1_ATResponseMsg.GetCommandkey(parts[1]);
                return TU1_MsgParse.GetCommandType(cmdkey.ToUpper());
            }
            return ECommandType.none;

        }
        //当回复的数据文本的时候，需要先将对象转换为字符串。
        public static ECommandType GetCommandtype(string bodyData)
        {
            // Unlike the byte overload, this accepts an OK prefix on any string of two or more
            // characters. It guards the ERROR check with its own length test and takes the key
            // from the whole string.
            if (bodyData.Length >= 2)
            {
                if (bodyData.Substring(0, 2).CompareTo("OK") == 0 || (bodyData.Length >= 5 && bodyData.Substring(0, 5).CompareTo("ERROR") == 0))
                    return ECommandType.CommandResult;
            }
            string cmdkey = TU1_ATResponseMsg.GetCommandkey(bodyData);
            // GetCommandkey needs a leading '$'. Text without one gives "", which the table lookup
            // matches to a blank entry and reports as FreeCommand.
            return TU1_MsgParse.GetCommandType(cmdkey.ToUpper());
        }
        /// <summary>
        /// 创建ATResponseMsg
        /// </summary>
        public static TBaseMsg MakeResponseMsg(TU1_MsgInfo msginfo, byte[] data)
        {
            // Stays 0 on the SMS and console paths, so the GF, GFEN and None objects built there
            // carry a length of 0.
            ushort MsgLength = 0;       //获取指令报文整体长度
            ECommandType cmd_type = ECommandType.none;

            string bodystr = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // data is passed by reference, and the body used for classification is the
                    // first MsgLength bytes of what data holds after the call.
                    MsgLength = TByteArray.UInt16ConvertSequela(ref data);     //提取并移除前2个性质的报文指令总长度TBaseMsg
                    byte[] btBodyData = TByteArray.CopyBytes(data, 0, MsgLength);
                    cmd_type = TU1_ATResponseMsg.GetCommandtype(btBodyData);
                    // On TCP/UDP only OBDGDTC gets its own class. Every other type, CommandResult
                    // included, becomes TU1_ATResponseMsg_None.
                    switch (cmd_type)
                    {
                        case ECommandType.U1_OBDGDTC:
                            TU1_ATResponseMsg_OBDGDTC dtc = new TU1_ATResponseMsg_OBDGDTC(msginfo, btBodyData);
                            // DataLength is set after construction so that AnalysisMsg can cut the
                            // right number of bytes for this reply.
                            dtc.DataLength = MsgLength;
                            return dtc;

                    }
                    // The None object receives all of data, not just the MsgLength-byte body,
                    // together with the length.
                    return new TU1_ATResponseMsg_None(msginfo, data, MsgLength);

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // SMS and console bytes are decoded as UTF-16 and stripped of non-ASCII
                    // characters for classification only. Each subclass below still receives the
                    // undecoded data.
                    bodystr = System.Text.Encoding.Unicode.GetString(data);
                    //消除非ASCII字符
                    bodystr = TByteArray.ASCIIFilter(bodystr);
                    cmd_type = TU1_ATResponseMsg.GetCommandtype(bodystr);
                    switch (cmd_type)
                    {
                        case ECommandType.U1_ModemID:
                            return new TU1_ATResponseMsg_ModemID(msginfo, data);
                        case ECommandType.U1_Hosts:
                            return new TU1_ATResponseMsg_Hosts(msginfo, data);
                        case ECommandType.U1_IPType:
                            return new TU1_ATResponseMsg_IPType(msginfo, data);
                        case ECommandType.U1_NetConfig:
                            return new TU1_ATResponseMsg_NetConfig(msginfo, data);
                        case ECommandType.U1_SMSDST:
                            return new TU1_ATResponseMsg_SMSDST(msginfo, data);
                        case ECommandType.U1_PDSR:
                            return new TU1_ATResponseMsg_PDSR(msginfo, data);
                        case ECommandType.U1_HeartBeat:
                            return new TU1_ATResponseMsg_HeartBeat(msginfo, data);
                        case ECommandType.U1_GPRSEN:
                            return new TU1_ATResponseMsg_GPRSEN(msginfo, data);
                        case ECommandType.U1_APN:
                            return new TU1_ATResponseMsg_APN(msginfo, data);
                        case ECommandType.U1_PWRM:
                            return new TU1_ATResponseMsg_PWRM(msginfo, data);
                        case ECommandType.U1_OBDMODE:
                            return new TU1_ATResponseMsg_OBDMODE(msginfo, data);
                        case ECommandType.U1_OBDRPT:
                            return new TU1_ATResponseMsg_OBDRPT(msginfo, data);
                        case ECommandType.U1_GF:
                            return new TU1_ATResponseMsg_GF(msginfo, data, MsgLength);
                        case ECommandType.U1_GFEN:
                            return new TU1_ATResponseMsg_GFEN(msginfo, data, MsgLength);
                        case ECommandType.U1_FormatType:
                            return new TU1_ATResponseMsg_FormatType(msginfo, data);
                        case ECommandType.U1_SCHED:
                            return new TU1_ATResponseMsg_SCHED(msginfo, data);
                        case ECommandType.U1_OBDGDTC:
                            return new TU1_ATResponseMsg_OBDGDTC(msginfo, data);
                        case ECommandType.CommandResult:
                            return new TU1_ATResponseMsg_CommandResult(msginfo, data);

                        default:
                            // Unmatched command types, FreeCommand and none among them, fall back
                            // to TU1_ATResponseMsg_None.
                            return new TU1_ATResponseMsg_None(msginfo, data, MsgLength);
                    }

                default:
                    // Other connection types give null, and that null makes AnalysisMsg stop and
                    // return the messages parsed so far.
                    return null;
            }
        }

        #endregion

        #region 子函数

        /// <summary>
        /// 获取指令，从"$XXX=xxx"中取XXX
        /// </summary>
        /// <param name="data">数据</param>
        /// <returns>指令</returns>
        public static string GetCommandkey(string data)
        {
            // Needs a leading '$' and an '=' at index 2 or later. "$HB=30\r\n" has '=' at 3 and
            // yields "HB", while "HB=30" and "$=1" yield "".
            if (data == "") return "";
            string str = GetCommandValue(data);
            string key = "";
            if (data[0] == '$')             //说明有Key;
            {
                int index = data.IndexOf("=");
                if (index > 1)
                {
                    key = data.Substring(1, index - 1);
                    return key;
                }
            }
            return "";
        }

        /// <summary>
        /// 获取指令， 从 "$XXX=xxx" 中取xxx, 如果No Value，返回""
        /// </summary>
        /// <param name="data">数据</param>
        /// <returns>值</returns>
        public static string GetCommandValue(string data)
        {
            string str = "";
            // With no '=' the result is "". If CR or LF is missing anywhere in the string, the
            // value runs to the end. Otherwise the value stops at the first CR, but only when that
            // CR comes after '=' and LF follows it directly; any other layout returns "".
            int index = data.IndexOf("=");
            if (index >= 0)
            {
                byte[] CR = { 13 };
                byte[] LF = { 10 };
                int iCRIndex = data.IndexOf(TByteArray.ConvertToString(CR));
                int iLFndex = data.IndexOf(TByteArray.ConvertToString(LF));
                // "$HB=30" gives "30". In "$HB=30\r\n", CR is at 6 and LF at 7, so Substring(4, 2)
                // also gives "30". "$HB=30\n" has no CR, so the result is "30\n".
                if (iCRIndex == -1 || iLFndex == -1)
                {
                    str = data.Substring(index + 1);
                    return str;
                }
                else
                    if (iCRIndex > index && iCRIndex + 1 == iLFndex)
                    {
                        str = data.Substring(index + 1, iCRIndex - (index + 1));
                        return str;
                    }
            }
            return "";
        }
        #endregion

    }
    #endregion

    #region GF指令响应报文
    /// <summary>
    /// GF指令响应报文
    /// </summary>
    public class TU1_ATResponseMsg_GF : TU1_ATResponseMsg
    {
        /// <summary>
        /// GF指令响应报文数据结构
        /// </summary>
        SU1_Command_GF[] BaseData;
        /// <summary>
        /// AT指令的响应报文初始化
        /// </summary>
        /// <param name="msginfo">报文包头</param>
        /// <param name="data">正文</param>
        /// <param name="DataLength">报文正文长度</param>
        public TU1_ATResponseMsg_GF(TU1_MsgInfo msginfo, byte[] data, ushort DataLength)
        {
            // Stores the raw bytes and the length, marks the type as U1_GF and parses at once. A
            // malformed number therefore throws FormatException from int.Parse or float.Parse
            // here.
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.FDataLength = DataLength;
            this.CommandType = ECommandType.U1_GF;

            string str = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // TCP/UDP bodies are read as ASCII and SMS/console bodies as UTF-16. Any other
                    // connection type leaves str empty, and Parser then finds no '=' and returns a
                    // GF with default fields.
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }


            this.BaseData = Parser(str);
        }

        /// <summary>
        /// 转换成字符串格式（WEB用）
        /// </summary>
        public override string DataToString()
        {
            string strMsgInfo = "";

            // strMsgInfo is never empty after the type prefix, so every entry is preceded by a
            // space.
            strMsgInfo = strMsgInfo + CommandType.ToString() + ",";
            for (int i = 0; i < this.BaseData.Length; i++)
            {
                if (strMsgInfo != "") strMsgInfo += " ";
                strMsgInfo += BaseData[i].DataToString(false);
            }
            return strMsgInfo;
        }

        /// <summary>
        /// 格式化成结构体
        /// </summary>
        public SU1_Command_GF[] DataToStruct()
        {
            // Returns the stored array itself, which Parser always fills with exactly one
            // SU1_Command_GF.
            return this.BaseData;
        }

        /// <summary>
        /// 解析GF指令回复报文数据
        /// </summary>
        public static SU1_Command_GF[] Parser(string ATCommand)
        {
            SU1_Command_GF GF_New = new SU1_Command_GF();
            // Dropping a leading '$' does not change the value, because GetCommandValue only looks
            // for '='.
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$')) TByteArray.CutString(ref ATCommand, 1);
            string BaseData = TU1_ATResponseMsg.GetCommandValue(ATCommand);
            //取值
            string[] strBaseValue = BaseData.Split(',');
            // The number of comma fields picks the layout. Three or four fields are a single
            // vertex, and the fourth field adds its number No. Six fields are a polygon header,
            // and seven are a circle with entry and exit radii. Any other count leaves GF_New at
            // its default values.
            switch (strBaseValue.Length)
            {
                case 3:         //全球型对象  有次序号，If one waypoint then include Index
                    SU1_Command_GF_Vertices gfv_default = new SU1_Command_GF_Vertices();
                    gfv_default.Index = int.Parse(strBaseValue[0]);
                    // With only three fields, the vertex number is fixed at 1.
                    gfv_default.No = 1;
                    gfv_default.Latitude = float.Parse(strBaseValue[1]);
                    gfv_default.Longitude = float.Parse(strBaseValue[2]);
                    GF_New.GF_Vertices = new SU1_Command_GF_Vertices[1] { gfv_default };              //全球型复杂多边形围栏
                    break;
                case 4:         //全球型对象, Multiple waypoints then include Index
                    SU1_Command_GF_Vertices gfv_multiple = new SU1_Command_GF_Vertices();
                    gfv_multiple.Index = int.Parse(strBaseValue[0]);
                    gfv_multiple.No = int.Parse(strBaseValue[1]);
                    gfv_multiple.Latitude = float.Parse(strBaseValue[2]);
                    gfv_multiple.Longitude = float.Parse(strBaseValue[3]);
                    GF_New.GF_Vertices = new SU1_Command_GF_Vertices[1] { gfv_multiple };             //全球型复杂多边形围栏
                    break;
                case 6:
                    GF_New.Index = int.Parse(strBaseValue[0]);
                    GF_New.Prefix = int.Parse(strBaseValue[1]);
                    GF_New.Type = int.Parse(strBaseValue[2]);
                    GF_New.Delay = int.Parse(strBaseValue[3]);
                    GF_New.MinMovement = int.Parse(strBaseValue[4]);
                    GF_New.VerticeCount = int.Parse(strBaseValue[5]);
                    //再定义 GF_New.GF 结构体
                    GF_New.GF_Vertices = new SU1_Command_GF_Vertices[GF_New.VerticeCount];
                    GF_New.Entry_Radius = 0;
                    GF_New.Exit_Radius = 0;
                    break;
                // For "$GF=1,2,3,4,100,200,300", the seven fields give Index 1, Prefix 2, Type 3,
                // Delay 4, MinMovement 100, Entry_Radius 200 and Exit_Radius 300, plus one empty
                // vertex slot.
                case 7:        //圆形
                    GF_New.Index = int.Parse(strBaseValue[0]);
                    GF_New.Prefix = int.Parse(strBaseValue[1]);
                    GF_New.Type = int.Parse(strBaseValue[2]);
                    GF_New.Delay = int.Parse(strBaseValue[3]);
                    GF_New.MinMovement = int.Parse(strBaseValue[4]);
                    GF_New.VerticeCount = 0;
                    GF_New.Entry_Radius = int.Parse(strBaseValue[5]);
                    GF_New.Exit_Radius = int.Parse(strBaseValue[6]);
                    GF_New.GF_Vertices = new SU1_Command_GF_Vertices[1];
                    break;
            }
            SU1_Command_GF[] msginfo = new SU1_Command_GF[1] { GF_New };
            return msginfo;
        }

    }
    #endregion

    #region GF_Vertices指令响应报文（该报文是WEB终端标识）
    /// <summary>
    /// GF_Vertices指令响应报文（该报文是WEB终端标识）
    /// </summary>
    public class TU1_ATResponseMsg_GF_Vertices : TU1_ATResponseMsg
    {
        /// <summary>
        /// SU1_Command_GF_Vertices数据结构
        /// </summary>
        SU1_Command_GF_Vertices[] BaseData;
        /// <summary>
        /// AT指令的响应报文初始化
        /// </summary>
        /// <param name="msginfo">报文包头</param>
        /// <param name="data">正文</param>
        /// <param name="DataLength">报文正文长度</param>
        public TU1_ATResponseMsg_GF_Vertices(TU1_MsgInfo msginfo, byte[] data, ushort DataLength)
        {
            // Reports U1_GF just as TU1_ATResponseMsg_GF does, so the command type alone does not
            // tell the two classes apart.
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.FDataLength = DataLength;
            this.CommandType = ECommandType.U1_GF;
            string str = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    str = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    str = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            // Parser returns a list, and ToArray stores one vertex per LF-separated line.
            this.BaseData = Parser(str).ToArray();
        }

        /// <summary>
        /// 转换成字符串格式（WEB用）
        /// </summary>
        public override string DataToString()
        {
            string strMsgInfo = "";

            strMsgInfo = strMsgInfo + CommandType.ToString() + ",";
            for (int i = 0; i < this.BaseData.Length; i++)
            {
                if (strMsgInfo != "") strMsgInfo += " ";
                strMsgInfo += BaseData[i].DataToString();
            }
            return strMsgInfo;
        }

        /// <summary>
        /// 格式化成结构体
        /// </summary>
        public SU1_Command_GF_Vertices[] DataToStruct()
        {
            return this.BaseData;
        }

        /// <summary>
        /// GF指令XI字符串解析
        /// </summary>
        /// <param name="ATCommand"></param>
        /// <returns></returns>
        public static System.Collections.Generic.List<SU1_Command_GF_Vertices> Parser(string ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$')) TByteArray.CutString(ref ATCommand, 1);
            // Each piece between LF bytes is treated as one vertex line.
            List<string> strBaseData = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(new byte[] { 10 }));
            List<SU1_Command_GF_Vertices> BaseData = new List<SU1_Command_GF_Vertices>();
            for (int i = 0; i < strBaseData.Count; i++)
            {
                // Appending LF means a line that still ends in CR shows CR directly followed by
                // LF, so GetCommandValue cuts the value at CR. A line without CR yields everything
                // after '=', including the LF, which float.Parse accepts as trailing white space.
                strBaseData[i] = strBaseData[i] + TByteArray.ConvertToString(new byte[] { 10 });
                List<string> strBaseValue = TByteArray.divideSring(TU1_ATResponseMsg.GetCommandValue(strBaseData[i]), ",");
                //取值
                SU1_Command_GF_Vertices GF_Vertices = new SU1_Command_GF_Vertices();
                // Three fields carry no sequence number, and No is set to 0 here, whereas
                // TU1_ATResponseMsg_GF.Parser sets 1 for the same layout.
                if (strBaseValue.Count == 3)        //全球型对象  有次序号，If one waypoint then include Index
                {
                    GF_Vertices.Index = int.Parse(strBaseValue[0]);
                    GF_Vertices.Latitude = float.Parse(strBaseValue[1]);
                    GF_Vertices.Longitude = float.Parse(strBaseValue[2]);
                    GF_Vertices.No = 0;
                }
                else
                    if (strBaseValue.Count == 4)        //全球型对象  有次序号，If one waypoint then include Index
                    {
                        GF_Vertices.Index = int.Parse(strBaseValue[0]);
                        GF_Vertices.No = int.Parse(strBaseValue[1]);
                        GF_Vertices.Latitude = float.Parse(strBaseValue[2]);
                        GF_Vertices.Longitude = float.Parse(strBaseValue[3]);
                    }
                // A line with any other field count, including one without '=', is still added as
                // a vertex with zero values.
                BaseData.Add(GF_Vertices);
            }
            return BaseData;
        }
    }
    #endregion
}
