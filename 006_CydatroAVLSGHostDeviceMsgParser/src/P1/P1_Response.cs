/*
 * Holds the P1 reply and request classes that are not tied to a single settings record. One class
 * keeps a raw body and can wrap it in a binary response frame, another reads an OK or ERROR result
 * together with the command it refers to, and a request class reads a modem ID. Each constructor
 * that takes a message info stores it along with the raw bytes and a command type before parsing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_None : TP1_ATResponseMsg
    {
        private byte[] BodyMsg;
        /// <summary>
        /// 사용 목적 : BS쪽과 통신을 하다보면 P1에 보낼때 원본 메시지 만을 보내야 할때가 발생하고, 그럴경우 Parser와 Wrapping 
        /// Encording을 사용할수 없기때문에 만들었습니다. 
        /// </summary>
        /// <param name="body"></param>
        public TP1_ATResponseMsg_None(byte[] body)
        {
          // This constructor sets only the body; MsgInfo, Fmsg and CommandType are left unset.
          this.BodyMsg = body;
        }

        public TP1_ATResponseMsg_None(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.none;
            this.BodyMsg = data;
        }

        public override string DataToString()
        {
            string Result = TByteArray.ConvertToString(BodyMsg);
            return Result;
        }

        /// <summary>
        /// Frame layout: the transaction ID from GetBytesSequela, then bytes 1 and 1 (the pair the
        /// GPRS header reads as a response), then a two-byte body length in BitConverter order,
        /// then the body. With a two-byte ID, a 3-byte body gives 2+1+1+2+3 = 9 bytes; for bodies
        /// over 65535 bytes, the cast truncates the length.
        /// </summary>
        public byte[] Get_ATResponseMsg(UInt16 TransactionID)
        {
            MemoryStream Result = new MemoryStream();
            BinaryWriter MsgPut = new BinaryWriter(Result);
            UInt16 Length = (UInt16)BodyMsg.Length;
            MsgPut.Write(TByteArray.GetBytesSequela(TransactionID));
            MsgPut.Write((byte)1);
            MsgPut.Write((byte)1);
            MsgPut.Write(BitConverter.GetBytes(Length));
            MsgPut.Write(BodyMsg);
            return Result.ToArray();
        }
    }

    //==========Command Result Parser
    public class TP1_ATResponseMsg_CommandResult : TP1_ATResponseMsg
    {
        #region Constructor

        private ECommandType FCommandKey;
        private string BaseData;

        public ECommandType CommandKey { get { return FCommandKey; } set { FCommandKey = value; } }

        public enum EResult { Error, OK };
        /// <summary>
        /// Starts as Error, so a reply that does not split into exactly two parts, or whose first
        /// part is neither OK nor ERROR, stays Error.
        /// </summary>
        private EResult FResult = EResult.Error;

        public TP1_ATResponseMsg_CommandResult(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.CommandResult;
            string ATCommand = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    ATCommand = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    ATCommand = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }
            this.BaseData = ATCommand;
            // Parser writes straight into both fields through ref, so the result and the command
            // key are both set before the constructor returns.
            TP1_ATResponseMsg_CommandResult.Parser(ATCommand, ref this.FResult, ref this.FCommandKey);
        }

        #region CommandKey

        /// <summary>
        /// Splits on ':' and drops empty parts, e.g. "$OK:SET_AGPS=1\n" gives "$OK" and
        /// "SET_AGPS=1\n". A leading '$' is stripped from the first part before it is matched
        /// against "OK" or "ERROR". Otherwise Result keeps its incoming
        /// value.
        /// </summary>
        static public void Parser(string ATCommand, ref EResult Result, ref ECommandType FCommandKey)
        {
            //$OK:SET_AGPS=1/0\n
            //$ERROR:SET_AGPS\r\n or $ERROR:SET_AGPS=1\n
            char[] Token = new char[] { ':' };
            string[] ParsedString = ATCommand.Split(Token, StringSplitOptions.RemoveEmptyEntries);
            if (ParsedString.Length == 2)
            {
                switch (ParsedString[0].TrimStart('$'))
                {
                    case "OK":
                        Result = EResult.OK;
                        break;
                    case "ERROR":
                        Result = EResult.Error;
                        break;
                }

                // Trim removes the trailing line ending, so "SET_AGPS=1\n" is looked up as
                // "SET_AGPS=1".
                FCommandKey = TP1_MsgParse.GetCommandType(ParsedString[1].Trim());
            }
        }
        #endregion

        #endregion

        public override string DataToString()
        {
            return BaseData;
        }
    }

    // Request
    public class TP1_ATRequestCommand_ModemID : TP1_ATRequestCommand
    {
        private SP1_Command_ModemID BaseData;

        public TP1_ATRequestCommand_ModemID(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_ModemID;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // Over tcp and udp, the payload starts with a two-byte length that is read
                    // into FDataLength before the value text; sms and console input has no such
                    // prefix.
                    this.FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }
            List<string> ParsedString = GetCommandValue(TByteArray.ConvertToString(data));
            // Only the first value is used; an empty list throws on the index, and a non-numeric
            // value throws in UInt64.Parse.
            BaseData.ModemID = UInt64.Parse(ParsedString[0]);
       }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_ModemID DataToStruct()
        {
            return BaseData;
        }
    }
}
