/*
 * Serves as the base for outgoing U1 AT commands. A subclass supplies the text through
 * ToATCommand, and Get_RequestMsg wraps that text for the chosen link: a six-byte binary header
 * for TCP/UDP, the bare text for SMS, and the text plus CR LF for the console. The static helpers
 * split a "$KEY=value" command into its key and value. GetCommandType passes the key to
 * TU1_MsgParse's command table to get an ECommandType.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{

    #region 请求报文基类（U1）
    /// <summary>
    /// ATRequestMsg
    /// </summary>
    public abstract class TU1_ATRequestMsg : TBaseMsg
    {
        public TU1_ATRequestMsg()
        { }
        /// <summary>
        /// 指令类型属性
        /// </summary>
        public ECommandType CommandType
        {
            get { return this.FCommandType; }
            set { this.FCommandType = value; }
        }

        /// <summary>
        /// Starts as none until a subclass or the CommandType setter assigns a type.
        /// </summary>
        protected ECommandType FCommandType = ECommandType.none;     //指令类型 
        /// <summary>
        /// 请求类型属性（设置或查询）
        /// </summary>
        protected ERequestType FRequestType = ERequestType.Query;       //类型（设置或查询）

        #region  子函数
        /// <summary>
        /// 获取指令类型
        /// </summary>
        /// <param name="command">指令</param>
        /// <returns>指令类型</returns>
        public static ECommandType GetCommandType(string command)
        {
            // GetCommandkey returns "" when it cannot find a key. TU1_MsgParse.GetCommandType
            // matches "" against blank entry 0 of its table, so an unparseable command comes back
            // as FreeCommand rather than none.
            string cmdkey = GetCommandkey(command);
            return TU1_MsgParse.GetCommandType(cmdkey);
        }

        /// <summary>
        /// 取出AT指令中的关键字
        /// </summary>
        public static string GetCommandkey(string command)
        {
            string body = "";
            // Without a '$', body stays empty, so the '=' search below fails and the result is "".
            // For "AT$HB=30", body becomes "HB=30" and the key is "HB".
            int index = command.IndexOf("$");
            //先截去$前的字符
            if (index > -1)
            {
                body = command.Substring(index + 1, command.Length - (index + 1));
            }
            index = body.IndexOf("=");
            // index > 1 requires at least two characters before '=', so a one-letter key such as
            // "A=1" also gives "".
            if (index > 1)
            {
                body = body.Substring(0, index);
                return body;
            }
            return "";
        }

        /// <summary>
        /// 取出AT指令中的值
        /// </summary>
        public static string GetCommandValue(string command)
        {
            if (command == "") return "";
            string body = "";
            int index = command.IndexOf("=");
            // The value is everything after the first '=', including any trailing CR LF: "$HB=30"
            // gives "30", and "$HB=" gives "".
            if (index >= 0 && command.Length >= 2)
            {
                body = command.Substring(index + 1);
                return body;
            }
            return "";
        }

        /// <summary>
        /// 获取请求报文
        /// </summary>
        public byte[] Get_RequestMsg(ushort TransactionID, EMsgConnectionType type, Encoding TextEncoding)
        {
            byte[] buffer;
            byte[] SourceBuffer;
            switch (type)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // ToBinary is virtual, so an override changes only what TCP/UDP sends. The SMS
                    // and console branches call ToATCommand directly.
                    byte[] CommandBuffer = ToBinary(TextEncoding);
                    buffer = new byte[6 + CommandBuffer.Length];
                    // The ushort cast keeps only the low 16 bits of the body length.
                    ushort MsgLength = (ushort)CommandBuffer.Length;            //报文体长度
                    //将int转成byte[]                    
                    byte[] MsgLengthByte = System.BitConverter.GetBytes(MsgLength);
                    //Byte[] TransactionID
                    byte[] TransactionIDByte = System.BitConverter.GetBytes(TransactionID);
                    // BitConverter emits bytes in host order, so on a little-endian host taking
                    // [1] and then [0] writes the high byte first. For transaction ID 0x1234 and a
                    // 5-byte body, the header is 12 34 01 00 00 05, and the body follows from
                    // offset 6.
                    buffer[0] = TransactionIDByte[1];
                    buffer[1] = TransactionIDByte[0];
                    buffer[2] = 0x01;
                    buffer[3] = 0x00;
                    buffer[4] = MsgLengthByte[1];
                    buffer[5] = MsgLengthByte[0];
                    for (int i = 0; i <= CommandBuffer.Length - 1; i++)
                    {
                        buffer[i + 6] = CommandBuffer[i];
                    }
                    return buffer;

                case EMsgConnectionType.sms:
                    string stractcmd = this.ToATCommand();
                    // SMS carries the command text alone, with no header and no terminator.
                    SourceBuffer = TextEncoding.GetBytes(stractcmd);
                    return SourceBuffer;

                case EMsgConnectionType.console:
                    string stractcmd2 = this.ToATCommand();
                    SourceBuffer = TextEncoding.GetBytes(stractcmd2);
                    byte[] SourceBuffer2 = new byte[SourceBuffer.Length + 2];
                    SourceBuffer.CopyTo(SourceBuffer2, 0);
                    // The console form appends CR (0x0d) and LF (0x0a) after the encoded text.
                    SourceBuffer2[SourceBuffer.Length + 0] = 0x0d;
                    SourceBuffer2[SourceBuffer.Length + 1] = 0x0a;
                    return SourceBuffer2;

                default:
                    // Any other connection type returns null, so callers must check the result
                    // before sending.
                    return null;
            }
        }

        /// <summary>
        /// 格式化成二进制数据的AT指令
        /// </summary>
        public virtual byte[] ToBinary(Encoding TextEncoding)
        {
            // The default binary form is just the AT text in the encoding the caller supplies.
            string command = this.ToATCommand();
            byte[] BaseData = TextEncoding.GetBytes(command);
            return BaseData;
        }
        /// <summary>
        /// 格式化成字符串格式
        /// </summary>
        public abstract string ToATCommand();
        #endregion
    }
    #endregion

}
