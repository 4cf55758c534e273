/*
 * Decodes replies for six device settings: GPSS, Motion, NetConfig, SMSVIP, SOS and URL. Each
 * class keeps the message info and raw bytes, sets its command type, decodes the bytes as ASCII
 * for tcp or udp and as UTF-16 for sms or console, and parses once into BaseData. Each static
 * Parser drops a leading '$', takes the command value, splits it on commas and fills its struct by
 * position, leaving defaults when too few fields arrive. DataToString and DataToStruct only read
 * the stored result.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_GPSS : TP1_ATResponseMsg
    {
        /// <summary>
        /// Holds the parsed GPSS reply; it is assigned only in the constructor.
        /// </summary>
        SP1_Command_GPSS BaseData;

        public TP1_ATResponseMsg_GPSS(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_GPSS;

            string stringData = "";
            // ASCII decoding maps each byte above 127 to '?'. UTF-16 decoding pairs the bytes, so
            // an odd trailing byte becomes a replacement character. Other connection types give
            // empty text.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    stringData = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    stringData = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            BaseData = Parser(stringData);
        }

        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        public SP1_Command_GPSS DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_GPSS Parser(String ATCommand)
        {
            // Parser is static, so it can be called on text directly without a message object;
            // only the constructor chooses the encoding.
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_GPSS ATStruct = new SP1_Command_GPSS();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // TimeOut and UpdateInterval are ints and UpdateMode is a byte. Fewer than three
            // fields leave every member at its default.
            if (parameters.Count >= 3)
            {
                ATStruct.TimeOut = int.Parse(parameters[0]);
                ATStruct.UpdateMode = byte.Parse(parameters[1]);
                ATStruct.UpdateInterval = int.Parse(parameters[2]);

                // The fourth field is optional. '60,1,30' sets TimeOut 60, UpdateMode 1 and
                // UpdateInterval 30, and leaves GPSEnable at its default. '60,1,30,1' also casts 1
                // to EGPSEnable without checking that it is defined.
                if (parameters.Count > 3)
                    ATStruct.GPSEnable = (SP1_Command_GPSS.EGPSEnable)int.Parse(parameters[3]);
            }

            return ATStruct;
        }
    }
    /// <summary>
    /// Motion needs five fields: an enable flag cast to EMotionEnable and four byte values.
    /// </summary>
    public class TP1_ATResponseMsg_Motion : TP1_ATResponseMsg
    {
        SP1_Command_Motion BaseData;

        public TP1_ATResponseMsg_Motion(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Motion;

            string stringData = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    stringData = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    stringData = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            BaseData = Parser(stringData);
        }

        /// <summary>
        /// The text reflects BaseData as parsed in the constructor; nothing reads Fmsg again later.
        /// </summary>
        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        public SP1_Command_Motion DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_Motion Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            // A new struct is created on every call, so values from earlier replies never carry
            // into this result.
            SP1_Command_Motion ATStruct = new SP1_Command_Motion();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Example: '1,10,2,5,60' gives MotionEnable from 1, Threshold 10, DebounceTime 2,
            // DetectDuration 5 and NoMotion 60. Any byte field above 255 makes byte.Parse throw
            // OverflowException, and the constructor fails.
            if (parameters.Count >= 5)
            {
                ATStruct.MotionEnable = (SP1_Command_Motion.EMotionEnable)int.Parse(parameters[0]);
                ATStruct.Threshold = byte.Parse(parameters[1]);
                ATStruct.DebounceTime = byte.Parse(parameters[2]);
                ATStruct.DetectDuration = byte.Parse(parameters[3]);
                ATStruct.NoMotion = byte.Parse(parameters[4]);
            }

            return ATStruct;
        }
    }
    public class TP1_ATResponseMsg_NetConfig : TP1_ATResponseMsg
    {
        SP1_Command_Netcfg BaseData;

        public TP1_ATResponseMsg_NetConfig(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_NetConfig;

            string stringData = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    stringData = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    stringData = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            BaseData = Parser(stringData);
        }

        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        public SP1_Command_Netcfg DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_Netcfg Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_Netcfg ATStruct = new SP1_Command_Netcfg();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Both fields are cast to enums without range checks. With fewer than two fields,
            // RoamingAllowed and AutoSwitch keep their defaults.
            if (parameters.Count >= 2)
            {
                ATStruct.RoamingAllowed = (SP1_Command_Netcfg.ERoamingAllowed)int.Parse(parameters[0]);
                // Example: '0,1' gives RoamingAllowed from 0 and AutoSwitch from 1.
                ATStruct.AutoSwitch = (SP1_Command_Netcfg.EAutoSwitch)int.Parse(parameters[1]);
            }

            return ATStruct;
        }
    }
    public class TP1_ATResponseMsg_SMSVIP : TP1_ATResponseMsg
    {
        SP1_Command_SMSVIP BaseData;

        public TP1_ATResponseMsg_SMSVIP(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_SMSVIP;

            string stringData = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    stringData = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    stringData = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            BaseData = Parser(stringData);
        }

        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        public SP1_Command_SMSVIP DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_SMSVIP Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_SMSVIP ATStruct = new SP1_Command_SMSVIP();
            string command = GetCommandValue(ATCommand);
            // AuthorizedAddress is set to an empty string first, so it is empty rather than left
            // unset when fewer than four fields arrive.
            ATStruct.AuthorizedAddress = "";

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Example: '2,A1,1,0' gives Index 2, AuthorizedAddress 'A1', EventReport 1 and MsgType
            // 0. The address is taken from a single comma field, so an address containing a comma
            // would shift the later fields.
            if (parameters.Count >= 4)
            {
                // Index must be a numeric int, and the two byte fields must be 0 to 255.
                ATStruct.Index = int.Parse(parameters[0]);
                ATStruct.AuthorizedAddress = parameters[1];
                ATStruct.EventReport = byte.Parse(parameters[2]);
                ATStruct.MsgType = byte.Parse(parameters[3]);
            }

            return ATStruct;
        }
    }
    public class TP1_ATResponseMsg_SOS : TP1_ATResponseMsg
    {
        SP1_Command_SOS BaseData;

        public TP1_ATResponseMsg_SOS(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_SOS;

            string stringData = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    stringData = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    stringData = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            // No call here is wrapped in a try block, so a parse failure surfaces as an exception
            // from the constructor.
            BaseData = Parser(stringData);
        }

        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        public SP1_Command_SOS DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_SOS Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_SOS ATStruct = new SP1_Command_SOS();
             string command = GetCommandValue(ATCommand);

             List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
             // Four fields are required. Tracking and AckMethod are cast from ints to their enums,
             // while Destination and ACKMode are parsed as bytes. Example: '1,2,0,1' sets Tracking
             // from 1, Destination 2, ACKMode 0 and AckMethod from 1.
             if (parameters.Count >= 4)
             {
                 ATStruct.Tracking = (SP1_Command_SOS.ETracking)int.Parse(parameters[0]);
                 ATStruct.Destination = byte.Parse(parameters[1]);
                 ATStruct.ACKMode = byte.Parse(parameters[2]);
                 ATStruct.AckMethod = (SP1_Command_SOS.EAckMethod)int.Parse(parameters[3]);
             }

            return ATStruct;
        }
    }
    public class TP1_ATResponseMsg_URL : TP1_ATResponseMsg
    {
        SP1_Command_URL BaseData;

        public TP1_ATResponseMsg_URL(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_URL;

            string stringData = "";
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    stringData = System.Text.Encoding.ASCII.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    stringData = System.Text.Encoding.Unicode.GetString(data);
                    break;
            }

            // The URL text is kept as decoded, so non-ASCII characters sent over tcp or udp arrive
            // as '?'.
            BaseData = Parser(stringData);
        }

        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        public SP1_Command_URL DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_URL Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_URL ATStruct = new SP1_Command_URL();
            string command = GetCommandValue(ATCommand);
            // URL starts as an empty string, so a reply that yields no fields leaves it empty.
            ATStruct.URL = "";

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Only the first comma field is kept, so a URL containing a comma is cut at that comma
            // and the rest is dropped.
            if (parameters.Count >= 1)
            {
                ATStruct.URL = parameters[0];
            }

            return ATStruct;
        }
    }
}
