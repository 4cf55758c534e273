/*
 * Base classes for the A1 protocol's text commands, which have the form "$KEY=value". The request
 * side takes the text from a subclass's ToATCommand, encodes it, and wraps it for the connection:
 * a 6-byte header for TCP and UDP, nothing for SMS, and CR LF for the console. The response side
 * decodes an incoming body and reads the key between '$' and '='. It then looks the key up with
 * TA1_MsgParse.GetCommandType, builds the matching response subclass, and records the frame's body
 * length, which TA1_MsgParse later uses to cut the stream. Static helpers split such strings into
 * key and value.
 */
using System;
using System.Text;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    #region TA1_ATRequest

    /// <summary>
    /// Request base: subclasses supply ToATCommand, and ToBinary and Get_RequestMsg turn that text
    /// into wire bytes; the request type field starts as Query.
    /// </summary>
    public abstract class TA1_ATRequestMsg : TBaseMsg
	{
        /// <summary>
        /// 请求类型.
        /// </summary>
        protected ECommandType FCommandType = ECommandType.none;

        /// <summary>
        /// 请求类型.
        /// </summary>
        protected ERequestType FRequestType = ERequestType.Query;

        /// <summary>
        /// 构造函数.
        /// </summary>
        public TA1_ATRequestMsg()
        {
        }

        /// <summary>
        /// 请求类型.
        /// </summary>
        public ECommandType CommandType
        {
            get { return this.FCommandType; }
            set { this.FCommandType = value; }
        }

        /// <summary>
        /// 从指令获取命令类型
        /// </summary>
        /// <param name="command">16进制编码指令</param>
        /// <returns>命令类型</returns>
        public static ECommandType GetCommandType(string command)
        {
            string str = GetCommandkey(command);
            // Text with no "$" or no usable "=" yields an empty key, and GetCommandType matches an
            // empty key against the blank entry at index 0 of its list, so such text maps to
            // FreeCommand, not none.
            return TA1_MsgParse.GetCommandType(str);
        }

        public static string GetCommandkey(string command)
        {
            string str = "";
            // Everything after the first "$" is kept, so any prefix before it is ignored; without
            // "$" the string stays empty and the method returns "".
            int i = command.IndexOf("$");
            if (i > -1)
            {
                str = command.Substring(i + 1, command.Length - (i + 1));
            }

            i = str.IndexOf("=");
            // "=" must be at index 2 or later in the remaining text, so keys shorter than two
            // characters are rejected: "HOSTS=1,2" gives "HOSTS", while "X=1" gives "".
            if (i > 1)
            {
                str = str.Substring(0, i);
                return str;
            }

            return "";
        }

        /// <summary>
        /// 转换为TCP请求消息
        /// </summary>
        /// <param name="TransactionID">消息流水号</param>
        /// <returns>TCP请求消息２进制内容</returns>
        public byte[] Get_RequestMsg(ushort TransactionID, EMsgConnectionType type, Encoding TextEncoding)
        {
            // TCP and UDP frames are a 6-byte header followed by the encoded command. Bytes 0-1
            // hold TransactionID high byte first, bytes 2-3 are the constants 0x01 and 0x00, and
            // bytes 4-5 hold the body length high byte first; ID 0x0102 with a 10-byte body starts
            // 01 02 01 00 00 0A.
            switch (type)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] text = ToBinary(TextEncoding);
                    byte[] buffer = new byte[6 + text.Length];

                    // The length is cast to ushort without a check, so a body longer than 65535
                    // bytes would be recorded modulo 65536.
                    ushort len = (ushort)text.Length;
                    //High-High-Low-Low

                    byte[] LenBytes = System.BitConverter.GetBytes(len);

                    byte[] TransactionIDBuf = System.BitConverter.GetBytes(TransactionID);

                    // BitConverter.GetBytes follows the machine's byte order; taking index 1 first
                    // gives high-byte-first output on little-endian machines.
                    buffer[0] = TransactionIDBuf[1];
                    buffer[1] = TransactionIDBuf[0];

                    buffer[2] = 0x01;
                    buffer[3] = 0x00;

                    buffer[4] = LenBytes[1];
                    buffer[5] = LenBytes[0];

                    for (int i = 0; i <= text.Length - 1; i++)
                    {
                        buffer[i + 6] = text[i];
                    }
                    return buffer;
                case EMsgConnectionType.sms:
                    // SMS sends the bare command text with no header or terminator.
                    byte[] smsbody = ToBinary(TextEncoding);
                    return smsbody;
                case EMsgConnectionType.console:
                    byte[] consolebody = ToBinary(TextEncoding);
                    // Console output is the command text followed by CR (0x0D) and LF (0x0A).
                    byte[] tempBuf = new byte[consolebody.Length + 2];
                    consolebody.CopyTo(tempBuf, 0);
                    tempBuf[consolebody.Length] = 0x0D;
                    tempBuf[consolebody.Length + 1] = 0x0A;
                    return tempBuf;
            }
            // Any other connection type returns null, so callers must check before sending.
            return null;
        }

        /// <summary>
        /// 转换为二进制.
        /// </summary>
        /// <param name="TextEncoding">文字编码.</param>
        /// <returns>二进制数据.</returns>
        public virtual byte[] ToBinary(Encoding TextEncoding)
        {
            // The caller's encoding decides the bytes, so the same command can differ in length
            // between encodings, which changes the length written in the TCP header.
            string text = this.ToATCommand();
            byte[] temp = TextEncoding.GetBytes(text);
            return temp;
        }

        /// <summary>
        /// 返回此命令AT指令.
        /// </summary>
        /// <returns>AT指令.</returns>
        public abstract string ToATCommand();
	}
	#endregion

    #region TA1_ATResponseMsg

	/// <summary>
	/// Response base: holds the command type and the body length taken from the TCP/UDP frame;
	/// MakeResponseMsg is the entry point that picks the concrete subclass.
	/// </summary>
	public abstract class TA1_ATResponseMsg : TBaseMsg
	{

        /// <summary>
        /// 消息体长度Header Length.
        /// </summary>
        protected ushort FDataLength;

        /// <summary>
        /// 请求类型.
        /// </summary>
        protected ECommandType FCommandType = ECommandType.none;

        /// <summary>
        /// 消息体长度Header Length.
        /// </summary>
        public ushort DataLength
        {
            get { return this.FDataLength; }
            set { this.FDataLength = value; }
        }

        /// <summary>
        /// 解抽消息体.
        /// </summary>
        /// <param name="data">消息体.</param>
        protected virtual void AnlysisMsgBody(byte[] data)
        {
        }

        public byte[] Fmsg;
        public byte[] msg
        {
            get { return Fmsg; }
        }

        /// <summary>
        /// 从消息体中获取命令类型.
        /// </summary>
        /// <param name="bodyData">消息体.</param>
        /// <returns>命令类型.</returns>
        public static ECommandType GetCommandtype(string bodyData)
        {
            #region
            // Bodies starting with "OK" or "ERROR" are command results and are classified before
            // any key parsing; the check is case-sensitive, so "ok" falls through to the key
            // lookup.
            if ((bodyData.Length >= 2 && bodyData.Substring(0, 2).CompareTo("OK") == 0)
                || (bodyData.Length >= 5 && bodyData.Substring(0, 5).CompareTo("ERROR") == 0))
            {
                return ECommandType.CommandResult;
            }
            #endregion

            // The key is trimmed and upper-cased before lookup; an empty key maps to FreeCommand
            // through the blank first list entry, and an unknown key maps to none.
            string str = GetCommandkey(bodyData);
            str = str.Trim();
            return TA1_MsgParse.GetCommandType(str.ToUpper());
        }

        /// <summary>
        /// 生成A1响应回馈消息
        /// </summary>
        /// <param name="msginfo">通用消息头部</param>
        /// <param name="data">回馈消息体</param>
        /// <returns>A1响应回馈消息类型</returns>
        public static TBaseMsg MakeResponseMsg(TA1_MsgInfo msginfo, byte[] data)
        {
            ushort FDataLength = 0;
            ECommandType FCommandType = ECommandType.none;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // Reads the 2-byte length and removes it from data, so the response
                    // constructors get the body without it; the body ends at that length, and
                    // what follows in the packet is the next message.
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    data = TByteArray.GetBytes(data, 0, FDataLength);
                    // TCP and UDP bodies are decoded as ASCII for classification only; the
                    // constructors still receive the raw bytes.
                    string bodyData = Encoding.ASCII.GetString(data);
                    FCommandType = GetCommandtype(bodyData);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // SMS and console bodies are read as UTF-16 (Encoding.Unicode) and are not
                    // trimmed, and FDataLength stays 0 for them.
                    string smsBody = Encoding.Unicode.GetString(data);
                    FCommandType = GetCommandtype(smsBody);
                    break;
            }

            // TA1_MsgParse splits a tcp packet by DataLength.
            TA1_ATResponseMsg msg = MakeResponseMsg(msginfo, data, FCommandType, FDataLength);
            // DataLength is assigned after construction so every subclass carries the frame's body
            // length, which AnalysisMsg adds to the header size to cut this frame from the stream.
            msg.DataLength = FDataLength;
            return msg;
        }

        /// <summary>
        /// Only GF, GFEN and the fallback None receive the body length. Types without a case here,
        /// such as HeartBeat, Getpds, IMEI, FreeCommand and none, all become
        /// TA1_ATResponseMsg_None.
        /// </summary>
        private static TA1_ATResponseMsg MakeResponseMsg(TA1_MsgInfo msginfo, byte[] data, ECommandType FCommandType, ushort FDataLength)
        {
            switch (FCommandType)
            {
                case ECommandType.A1_ModemID:
                    return new TA1_ATResponseMsg_ModemID(msginfo, data);
                case ECommandType.A1_Hosts:
                    return new TA1_ATResponseMsg_Hosts(msginfo, data);
                case ECommandType.A1_IPType:
                    return new TA1_ATResponseMsg_IPType(msginfo, data);
                case ECommandType.A1_NetConfig:
                    return new TA1_ATResponseMsg_NetConfig(msginfo, data);
                case ECommandType.A1_APN:
                    return new TA1_ATResponseMsg_APN(msginfo, data);
                case ECommandType.A1_SMSDST:
                    return new TA1_ATResponseMsg_SMSDST(msginfo, data);


                case ECommandType.A1_PDSR:
                    return new TA1_ATResponseMsg_PDSR(msginfo, data);

                case ECommandType.A1_GF:
                    return new TA1_ATResponseMsg_GF(msginfo, data, FDataLength);
                case ECommandType.A1_GFEN:
                    return new TA1_ATResponseMsg_GFEN(msginfo, data, FDataLength);
                case ECommandType.CommandResult:
                    return new TA1_ATResponseMsg_CommandResult(msginfo, data);
                default:
                    return new TA1_ATResponseMsg_None(msginfo, data, FDataLength);
            }
        }


        /// <summary>
        /// 请求类型
        /// </summary>
        public ECommandType CommandType
        {
            get { return this.FCommandType; }
            set { this.FCommandType = value; }
        }


        /// <summary>
        /// 获取命令码
        ///     格式：$HOSTS=1,2,10.10.210.68,7988
        ///     返回：HOSTS
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public static string GetCommandkey(string data)
        {
            // The empty check guards the data[0] read below. Unlike the request-side version, '$'
            // must be the very first character, so leading spaces or a prefix yield "".
            if (data == "")
                return "";

            string value = GetCommandValue(data);
            string str = "";

            if (data[0] == '$')
            {
                int i = data.IndexOf("=");
                // "=" must be at index 2 or later, and the key is the text between '$' and '='.
                if (i > 1)
                {
                    str = data.Substring(1, i - 1);
                    return str;
                }
            }
            return "";
        }

		/// <summary>
		/// 获取字符串命令值
		///     格式：$HOSTS=1,2,10.10.210.68,7988
		///     返回：1,2,10.10.210.68,7988
		/// </summary>
		/// <param name="data"></param>
		/// <returns></returns>
		public static string GetCommandValue(string data)
		{
			string str = "";
			int i = data.IndexOf("=");
			// Without "=" the result is "". If either the byte-13 or the byte-10 marker is
			// missing, everything after the first "=" is returned.
			if (i >= 0)
			{
				byte[] hex0d = { 13 };  //回车CR
				byte[] hex0a = { 10 };  //换行线feed
				int i0d = data.IndexOf(TByteArray.ConvertToString(hex0d));
				int i0a = data.IndexOf(TByteArray.ConvertToString(hex0a));
				if (i0d == -1 || i0a == -1)
				{
					str = data.Substring(i + 1);
					return str;
				}
				else if (i0d > i && i0d + 1 == i0a)
				{
					// When the byte-13 marker comes after "=" and the byte-10 marker directly
					// follows it, the value stops before them. Arguments are evaluated left to
					// right: with "=" at 3 and the markers at 7 and 8, the start is 4, then ++i
					// makes i 4, so the length is 7 - 4 = 3. Any other marker layout returns "".
					str = data.Substring(i + 1, i0d - ++i);
					return str;
				}
			}
			return "";
		}
	}

    #endregion
}
