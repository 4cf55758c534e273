/*
 * Request messages sent to a P1 device as AT text. Each class fixes its CommandType in the
 * constructor, and the ModemID and Hosts classes also keep an ERequestType that ToATCommand turns
 * into either a query suffix or an assignment of the stored values. The free-text class passes its
 * string through unchanged. The binary class keeps a private copy of its bytes, shows them as hex
 * through TByteArray.ConverBytesToHex, and hands the raw bytes out only for console links through
 * Get_RequestMsg.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Net;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    /// <summary>
    /// P1 AT命令要求訊息的類別(P1 AT Command Request Class)
    /// </summary>
    public class TP1_ATRequestMsg_ModemID : TP1_ATRequestMsg
    {
        /// <summary>
        /// Set only by the two-argument constructor; with the one-argument constructor it keeps its
        /// default value.
        /// </summary>
        private SP1_Command_ModemID BaseData;

        /// <summary>
        /// 起始化物件。
        /// </summary>
        public TP1_ATRequestMsg_ModemID(ERequestType type)
            : base() 
        {
            // FRequestType decides in ToATCommand whether the command is a query or a setting.
            this.CommandType = ECommandType.P1_ModemID;
            this.FRequestType = type;
        }

        /// <summary>
        /// 起始化物件。
        /// </summary>
        public TP1_ATRequestMsg_ModemID(SP1_Command_ModemID Value, ERequestType type)
            : base()
        {
            this.BaseData = Value;
            this.CommandType = ECommandType.P1_ModemID;
            this.FRequestType = type;
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 取得AT命令字串(Get AT Command String)
        /// </summary>
        /// <returns>AT命令字串</returns>
        public override string ToATCommand()
        {
            // The text is "AT$" plus the entry at index 1 of DP1_CommandList, then "?" for Query,
            // or "=" and the modem ID for Setting. Any other request type leaves just the bare
            // name. For example, a Setting request with ModemID 123 ends in "=123".
            string s = "AT$" + TP1_MsgParse.DP1_CommandList[1];
            switch (this.FRequestType)
            {
                case ERequestType.Query:
                    s += "?";
                    break;
                case ERequestType.Setting:
                    s += "=" + BaseData.ModemID.ToString();
                    break;
            }
            return s;
        }
    }

    /// <summary>
    /// P1 AT命令要求訊息的類別(P1 AT Command Request Class)
    /// </summary>
    public class TP1_ATRequestMsg_Hosts : TP1_ATRequestMsg
    {
        private SP1_Command_Hosts BaseData;

        /// <summary>
        /// 起始化物件。
        /// </summary>
        public TP1_ATRequestMsg_Hosts(ERequestType type)
            : base() 
        {
            this.BaseData.Index = 0;
            this.BaseData.IPAddress = new IPAddress(0);
            this.BaseData.Port = 0;
            this.CommandType = ECommandType.P1_Hosts;
            this.FRequestType = type;
        }

        /// <summary>
        /// 起始化物件。
        /// </summary>
        public TP1_ATRequestMsg_Hosts(SP1_Command_Hosts Value, ERequestType type)
            : base()
        {
            this.BaseData = Value;
            this.CommandType = ECommandType.P1_Hosts;
            this.FRequestType = type;
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        /// <summary>
        /// 取得AT命令字串(Get AT Command String)
        /// </summary>
        /// <returns>AT命令字串</returns>
        public override string ToATCommand()
        {
            // Same layout as the modem ID command but with index 2 of DP1_CommandList. A Setting
            // request appends, after the "=", whatever BaseData.DataToString produces.
            string s = "AT$" + TP1_MsgParse.DP1_CommandList[2];
            switch (FRequestType)
            {
                case ERequestType.Query:
                    s += "?";
                    break;
                case ERequestType.Setting:
                    s += "=" + BaseData.DataToString();
                    break;
            }
            return s;
        }
    }


    /// <summary>
    /// P1 AT命令要求訊息的類別(P1 AT Command Request Class)
    /// </summary>
    public class TP1_ATRequestMsg_FreeCommand : TP1_ATRequestMsg
    {
        String FCommand;

        /// <summary>
        /// 起始化物件。
        /// </summary>
        public TP1_ATRequestMsg_FreeCommand(String Command)
            : base() 
        {
            // The string is stored as given and ToATCommand returns it verbatim, so it must
            // already be the complete command text. FRequestType is not set here.
            FCommand = Command;
            this.CommandType = ECommandType.FreeCommand;
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            string s = "";
            // A null Command passed to the constructor makes this ToString call throw
            // NullReferenceException.
            s += FCommand.ToString();
            return s;
        }

        /// <summary>
        /// 取得AT命令字串(Get AT Command String)
        /// </summary>
        /// <returns>AT命令字串</returns>
        public override string ToATCommand()
        {
            return FCommand;
        }
    }

    /// <summary>
    /// P1 AT命令要求訊息的類別(P1 AT Command Request Class)
    /// </summary>
    public class TP1_ATRequestMsg_BinaryCommand : TP1_ATRequestMsg
    {
        private Byte[] FCommand;

        /// <summary>
        /// 起始化物件。
        /// </summary>
        public TP1_ATRequestMsg_BinaryCommand(Byte[] Command)
            : base() 
        {
            // A fresh array is filled from Command, so later changes to the caller's array do not
            // reach this message. A null Command throws at Command.Length.
            FCommand = new Byte[Command.Length];
            Command.CopyTo(FCommand, 0);
            this.CommandType = ECommandType.BinaryCommand;
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            string s = "";
            s += TByteArray.ConverBytesToHex(FCommand);
            return s;
        }

        /// <summary>
        /// 取得AT命令字串(Get AT Command String)
        /// </summary>
        /// <returns>AT命令字串</returns>
        public override string ToATCommand()
        {
            // The AT form is the hex text of the bytes, the same text DataToString returns.
            return TByteArray.ConverBytesToHex(FCommand);
        }

        /// <summary>
        /// 取得要求訊息的資料流(Get Request Message Binary)
        /// </summary>
        /// <returns>要求訊息的資料流</returns>
        public override Byte[] Get_RequestMsg(UInt16 TransactionID, EMsgConnectionType type)
        {
            // Only console links receive the bytes; tcp, udp and any other connection type get
            // null. The array returned is the stored copy itself, not a new one.
            switch (type)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    break;
                case EMsgConnectionType.console:
                    return FCommand;
            }
            return null;
        }
    }
}
