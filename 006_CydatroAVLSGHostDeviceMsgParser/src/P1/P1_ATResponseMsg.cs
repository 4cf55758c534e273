/*
 * Parses P1 AT responses for the IMEI and SMSGP commands. Each constructor stores the message info
 * and raw bytes, then decodes the bytes to text according to the connection type. It hands that
 * text to the class's static Parser, which drops a leading '$', takes the value part through
 * GetCommandValue and splits it on commas. DataToStruct then returns the parsed values unchanged.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    /// <summary>
    /// P1 AT命令回應訊息的類別(P1 AT Command Response Class)
    /// </summary>
    public class TP1_ATResponseMsg_IMEI : TP1_ATResponseMsg
    {
        /// <summary>
        /// P1 基礎資料
        /// </summary>
        private SP1_Command_IMEI BaseData;

        /// <summary>
        ///起始化物件。
        /// </summary>
        public TP1_ATResponseMsg_IMEI(TP1_MsgInfo msginfo, Byte[] data)
            : base()
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_IMEI;
            string h ="";
            // tcp and udp carry ASCII bytes, while sms and console carry UTF-16 little-endian text
            // (Encoding.Unicode). Any other connection type leaves h empty, so Parser works on an
            // empty string.
            switch(msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    h = Encoding.ASCII.GetString(data); 
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    h = Encoding.Unicode.GetString(data);
                    break;
            }
           
            BaseData = Parser(h);
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            string s = "";
            s += BaseData.DataToString();
            return s;
        }

        /// <summary>
        /// 轉換結構 (Data To Struct)
        /// </summary>
        /// <returns>結構</returns>
        public SP1_Command_IMEI DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 將AT命令字串轉換成AT命令回應訊息類別(字串解析) 
        /// </summary>
        /// <param name="ATCommand">AT命令字串</param>
        /// <returns>AT命令回應訊息類別</returns>
        public static SP1_Command_IMEI Parser(string ATCommand)
        {
            // A leading '$' is handed to CutString only when more text follows it, so a lone "$"
            // reaches GetCommandValue as it is.
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_IMEI s;
            string value = GetCommandValue(ATCommand);
            s = new SP1_Command_IMEI();
            s.IMEI = "";
            // Only the first comma-separated piece is kept. If divideSring returns no pieces, the
            // IMEI stays empty rather than null.
            List<string> Body = TByteArray.divideSring(value, ",");
            if (Body.Count >= 1)
            {
                s.IMEI = Body[0];
            }
            return s;
        }
    }

    /// <summary>
    /// P1 AT命令回應訊息的類別(P1 AT Command Response Class)
    /// </summary>
    public class TP1_ATResponseMsg_SMSGP : TP1_ATResponseMsg
    {
        /// <summary>
        /// P1 基礎資料
        /// </summary>
        private SP1_Command_SMSGP[] BaseData;

        /// <summary>
        ///起始化物件。
        /// </summary>
        public TP1_ATResponseMsg_SMSGP(TP1_MsgInfo msginfo, Byte[] data)
            : base()
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_SMSGP;
            string h = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    h = Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    h = Encoding.Unicode.GetString(data);
                    break;
            }

            BaseData = Parser(h);
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            string s = "";
            // Entries are joined with single spaces and no trailing separator. Since Parser
            // returns one entry, this is just that entry's text.
            for (int i = 0; i < BaseData.Length; i++)
            {
                if (s != "")
                    s += " ";
                s += BaseData[i].DataToString();
            }
            return s;
        }

        /// <summary>
        /// 轉換結構 (Data To Struct)
        /// </summary>
        /// <returns>結構</returns>
        public SP1_Command_SMSGP[] DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// 將AT命令字串轉換成AT命令回應訊息類別(字串解析) 
        /// </summary>
        /// <param name="ATCommand">AT命令字串</param>
        /// <returns>AT命令回應訊息類別</returns>
        public static SP1_Command_SMSGP[] Parser(string ATCommand)
        {
            SP1_Command_SMSGP s;
            s = new SP1_Command_SMSGP();
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            string value = GetCommandValue(ATCommand);
            s = new SP1_Command_SMSGP();
            List<string> Body = TByteArray.divideSring(value, ",");
            // Index and Mode need at least two pieces, otherwise both stay 0. int.Parse throws
            // FormatException for a non-numeric piece, so a value like "1,2" gives Index 1 and
            // Mode 2, while "1,x" fails the whole construction.
            if (Body.Count >= 2)
            {
                s.Index = int.Parse(Body[0]);
                s.Mode = int.Parse(Body[1]);
            }
            // The result is a one-element array even when no values were parsed.
            SP1_Command_SMSGP[] sArr = new SP1_Command_SMSGP[1];
            sArr[0] = s;
            return sArr;
        }
    }
}
