/*
 * Builds the AT command text for device settings, with one class per command. Each class stores a
 * CommandType and a request type. ToATCommand starts from "AT$" plus the name found in
 * TU1EPA_MsgParse.DU1EPA_CommandList at the CommandType's integer value. A Query request then
 * appends "?", and a Setting request appends "=" and the stored values. The free-form class skips
 * the prefix and lookup and returns its text as given.
 */
using System;

using Cydatro.AVLS.GHost.Utility;
using System.Net;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestMsg_ModemID : TU1EPA_ATRequestMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_ModemID BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_ModemID(ERequestType type)
        {
            // This constructor never assigns BaseData, so a Setting request built through it sends
            // whatever ModemID is unassigned. It fits the Query form, which reads no values.
            CommandType = ECommandType.U1EPA_ModemID;
            FRequestType = type;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_ModemID(SU1EPA_Command_ModemID Value, ERequestType type)
        {
            BaseData = Value;
            // CommandType is later used as the index into DU1EPA_CommandList, so each class's enum
            // value has to line up with that list's order.
            CommandType = ECommandType.U1EPA_ModemID;
            FRequestType = type;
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
        public override string ToATCommand()
        {
            // (int)CommandType indexes the list directly, so an enum value beyond the list's end
            // throws here instead of producing a command.
            string ATCommand = "AT$" + TU1EPA_MsgParse.DU1EPA_CommandList[(int)CommandType];

            // There is no default branch: a request type other than Query or Setting returns only
            // "AT$" and the name.
            switch (FRequestType)
            {
                case ERequestType.Query:
                    ATCommand += "?";
                    break;
                case ERequestType.Setting:
                    // The number is appended as decimal text. For example, a ModemID of 1234 gives
                    // "AT$<name>=1234".
                    ATCommand +=
                        "=" +
                        BaseData.ModemID;
                    break;
            }
            return ATCommand;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestMsg_Hosts : TU1EPA_ATRequestMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_Hosts BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_Hosts(ERequestType type)
        {
            BaseData.Index = 0;
            BaseData.FQDN = 0;
            BaseData.IPAddress = new IPAddress((long)0);
            CommandType = ECommandType.U1EPA_Hosts;
            FRequestType = type;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_Hosts(SU1EPA_Command_Hosts Value, ERequestType type)
        {
            BaseData = Value;
            CommandType = ECommandType.U1EPA_Hosts;
            FRequestType = type;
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
        public override string ToATCommand()
        {
            string ATCommand = "AT$" + TU1EPA_MsgParse.DU1EPA_CommandList[(int)CommandType];

            switch (FRequestType)
            {
                case ERequestType.Query:
                    ATCommand += "?";
                    break;
                case ERequestType.Setting:
                    // For Setting, the whole value text comes from
                    // SU1EPA_Command_Hosts.DataToString, so the order and separators of the fields
                    // sent are defined there and not in this class.
                    ATCommand +=
                        "=" +
                        BaseData.DataToString();
                    break;
            }
            return ATCommand;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestMsg_HeartBeat : TU1EPA_ATRequestMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_HeartBeat BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_HeartBeat(ERequestType type)
        {
            FRequestType = type;
            CommandType = ECommandType.U1EPA_HeartBeat;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_HeartBeat(SU1EPA_Command_HeartBeat Value, ERequestType type)
        {
            BaseData = Value;
            FRequestType = type;
            CommandType = ECommandType.U1EPA_HeartBeat;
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
        public override string ToATCommand()
        {
            string ATCommand = "AT$" + TU1EPA_MsgParse.DU1EPA_CommandList[(int)CommandType];

            switch (FRequestType)
            {
                case ERequestType.Query:
                    ATCommand += "?";
                    break;
                case ERequestType.Setting:
                    // As with Hosts, the value text after "=" is exactly what the stored values'
                    // DataToString returns.
                    ATCommand +=
                        "=" +
                        BaseData.DataToString();
                    break;
            }
            return ATCommand;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestMsg_PDSR : TU1EPA_ATRequestMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_PDSR BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_PDSR(ERequestType type)
        {
            CommandType = ECommandType.U1EPA_PDSR;
            FRequestType = type;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="type"></param>
        public TU1EPA_ATRequestMsg_PDSR(SU1EPA_Command_PDSR Value, ERequestType type)
        {
            BaseData = Value;
            CommandType = ECommandType.U1EPA_PDSR;
            FRequestType = type;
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
        public override string ToATCommand()
        {
            string ATCommand = "AT$" + TU1EPA_MsgParse.DU1EPA_CommandList[(int)CommandType];

            switch (FRequestType)
            {
                case ERequestType.Query:
                    ATCommand += "?";
                    break;
                case ERequestType.Setting:
                    // The PDSR setting text also comes entirely from the stored values'
                    // DataToString. The Query form sends only "?".
                    ATCommand +=
                        "=" +
                        BaseData.DataToString();
                    break;
            }
            return ATCommand;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestMsg_Getpds : TU1EPA_ATRequestMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_Getpds BaseData;

        /// <summary>
        /// 
        /// </summary>
        public TU1EPA_ATRequestMsg_Getpds()
        {

            // Getpds has no query form: both constructors fix the request type to Setting, and
            // ToATCommand handles only that case.
            FRequestType = ERequestType.Setting;
            CommandType = ECommandType.U1EPA_Getpds;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Value"></param>
        public TU1EPA_ATRequestMsg_Getpds(SU1EPA_Command_Getpds Value)
        {
            BaseData = Value;
            FRequestType = ERequestType.Setting;
            CommandType = ECommandType.U1EPA_Getpds;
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
        public override string ToATCommand()
        {
            string ATCommand = "AT$" + TU1EPA_MsgParse.DU1EPA_CommandList[(int)CommandType];

            switch (FRequestType)
            {
                case ERequestType.Setting:
                    // Option is always sent, while the remaining fields follow only when Year is
                    // positive.
                    ATCommand +=
                        "=" +
                        BaseData.Option;


                    // Year > 0 is the switch for the time block. With Year 0 the text is
                    // "AT$<name>=" plus Option alone. A positive Year appends Duration, Year,
                    // Month, Day, Hour and Minute, comma-separated in that order.
                    if (BaseData.Year > 0)
                        ATCommand +=
                            "," +
                            BaseData.Duration +
                            "," +
                            BaseData.Year +
                            "," +
                            BaseData.Month +
                            "," +
                            BaseData.Day +
                            "," +
                            BaseData.Hour +
                            "," +
                            BaseData.Minute;
                    break;
            }
            return ATCommand;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestMsg_GetCAM : TU1EPA_ATRequestMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_GetCAM BaseData;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="Value"></param>
        public TU1EPA_ATRequestMsg_GetCAM(SU1EPA_Command_GetCAM Value)
        {
            // GetCAM has only a value constructor and always uses the Setting form.
            BaseData = Value;
            CommandType = ECommandType.U1EPA_GetCAM;
            FRequestType = ERequestType.Setting;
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
        public override string ToATCommand()
        {
            string ATCommand = "AT$" + TU1EPA_MsgParse.DU1EPA_CommandList[(int)CommandType];

            switch (FRequestType)
            {
                case ERequestType.Setting:
                    // The value text is whatever SU1EPA_Command_GetCAM.DataToString produces, with
                    // no query branch.
                    ATCommand += "=" + BaseData.DataToString();
                    break;
            }
            return ATCommand;
        }
    }
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestMsg_FreeCommand : TU1EPA_ATRequestMsg
    {
        /// <summary>
        /// 
        /// </summary>
        private string FCommand;
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Command"></param>
        public TU1EPA_ATRequestMsg_FreeCommand(string Command)
        {
            // The text is stored as given. FRequestType is not set here, and ToATCommand never
            // reads it for this class.
            FCommand = Command;
            CommandType = ECommandType.FreeCommand;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            string ATCommand = "";
            ATCommand += FCommand.ToString();
            return ATCommand;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string ToATCommand()
        {
            // Returned verbatim, with no "AT$" prefix and no list lookup, so the text passed in
            // must already be the complete command.
            return FCommand;
        }
    }
}
