/*
 * Decodes replies for five device settings: Batl, Down, GKey, PKey and SKey. Each class stores the
 * message info and raw bytes, sets its command type, and decodes the bytes as ASCII for tcp or udp
 * and as UTF-16 for sms or console. It then hands the text to its static Parser, which drops a
 * leading '$', takes the value from GetCommandValue, splits it on commas and fills a new struct by
 * position. DataToString delegates to that struct and DataToStruct returns it, so both reflect the
 * parse done at construction.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    public class TP1_ATResponseMsg_Batl : TP1_ATResponseMsg
    {
        /// <summary>
        /// Holds the parsed reply; it is assigned only in the constructor.
        /// </summary>
        SP1_Command_Batl BaseData;

        public TP1_ATResponseMsg_Batl(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Batl;

            string stringData = "";
            // Any connection type other than the four listed falls through with empty text, which
            // is still passed to Parser. ASCII decoding turns each byte above 127 into '?'.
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
        /// Appends to an empty string, so the result is only the struct's own DataToString text.
        /// </summary>
        public override String DataToString()
        {
            String str = "";

            str += BaseData.DataToString();

            return str;
        }

        /// <summary>
        /// Returns the value parsed in the constructor; calling it does not parse again.
        /// </summary>
        public SP1_Command_Batl DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_Batl Parser(String ATCommand)
        {
            // A lone '$' is not cut, because the length must exceed one. Otherwise the text is
            // passed by reference to CutString with a count of 1, and whatever it leaves in
            // ATCommand is what GetCommandValue receives.
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_Batl ATStruct = new SP1_Command_Batl();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Fewer than two fields leave the struct at its defaults. With exactly two,
            // BatteryEvent and ShutdownTime are set and Voltage stays at its default. byte.Parse
            // throws on values above 255, so a first field of '300' fails the whole construction.
            if (parameters.Count >= 2)
            {
                // Example: '1,30' gives BatteryEvent 1 and ShutdownTime 30; '1,30,3.7' also sets
                // Voltage to 3.7.
                ATStruct.BatteryEvent = byte.Parse(parameters[0]);
                ATStruct.ShutdownTime = int.Parse(parameters[1]);

                if (parameters.Count >= 3)
                {
                    // Parsed with the invariant culture, so a reply such as "3.7" reads the same
                    // where the decimal separator is a comma.
                    ATStruct.Voltage = float.Parse(parameters[2], System.Globalization.CultureInfo.InvariantCulture);
                }
            }

            return ATStruct;
        }
    }
    /// <summary>
    /// Follows the same decoding path as the Batl reply, for a three-field Down value.
    /// </summary>
    public class TP1_ATResponseMsg_Down : TP1_ATResponseMsg
    {
        SP1_Command_Down BaseData;

        public TP1_ATResponseMsg_Down(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Down;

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

        public SP1_Command_Down DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_Down Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_Down ATStruct = new SP1_Command_Down();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // All three fields must be present and each must fit in a byte (0 to 255). With fewer
            // than three the struct keeps its defaults, and extra fields are ignored. Example:
            // '1,20,5' gives TriggerMode 1, Threshold 20 and DetectDuration 5.
            if (parameters.Count >= 3)
            {
                ATStruct.TriggerMode = byte.Parse(parameters[0]);
                ATStruct.Threshold = byte.Parse(parameters[1]);
                ATStruct.DetectDuration = byte.Parse(parameters[2]);
            }

            return ATStruct;
        }
    }
    /// <summary>
    /// GKey and PKey parse the same way: a press time followed by a pre-alarm enum, each into its
    /// own struct type.
    /// </summary>
    public class TP1_ATResponseMsg_GKey : TP1_ATResponseMsg
    {
        SP1_Command_GKey BaseData;

        public TP1_ATResponseMsg_GKey(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Gkey;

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

        public SP1_Command_GKey DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_GKey Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_GKey ATStruct = new SP1_Command_GKey();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // PressSec is an int. PreAlarm is cast from an int without a range check, so an
            // unknown number such as 9 is stored as an undefined EPreAlarm value rather than
            // rejected.
            if (parameters.Count >= 2)
            {
                ATStruct.PressSec = int.Parse(parameters[0]);
                ATStruct.PreAlarm = (SP1_Command_GKey.EPreAlarm)int.Parse(parameters[1]);
            }

            return ATStruct;
        }
    }
    public class TP1_ATResponseMsg_PKey : TP1_ATResponseMsg
    {
        SP1_Command_PKey BaseData;

        public TP1_ATResponseMsg_PKey(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Pkey;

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

        public SP1_Command_PKey DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_PKey Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_PKey ATStruct = new SP1_Command_PKey();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Needs at least two fields. A non-numeric field makes int.Parse throw a
            // FormatException out of the constructor.
            if (parameters.Count >= 2)
            {
                ATStruct.PressSec = int.Parse(parameters[0]);
                ATStruct.PreAlarm = (SP1_Command_PKey.EPreAlarm)int.Parse(parameters[1]);
            }

            return ATStruct;
        }
    }
    /// <summary>
    /// Differs from GKey and PKey by an extra PreAlarmSec between the press time and the enum, so
    /// the enum is read from the third field.
    /// </summary>
    public class TP1_ATResponseMsg_SKey : TP1_ATResponseMsg
    {
        SP1_Command_SKey BaseData;

        public TP1_ATResponseMsg_SKey(TP1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.P1_Skey;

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

        public SP1_Command_SKey DataToStruct()
        {
            return BaseData;
        }

        public static SP1_Command_SKey Parser(String ATCommand)
        {
            if (ATCommand.Length > 1)
                if (ATCommand[0].Equals('$'))
                    Utility.ByteStr.TByteArray.CutString(ref ATCommand, 1);

            SP1_Command_SKey ATStruct = new SP1_Command_SKey();
            string command = GetCommandValue(ATCommand);

            List<String> parameters = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(command, ",");
            // Example: '3,10,1' gives PressSec 3, PreAlarmSec 10 and PreAlarm cast from 1. A
            // two-field reply leaves all three at their defaults.
            if (parameters.Count >= 3)
            {
                ATStruct.PressSec = int.Parse(parameters[0]);
                ATStruct.PreAlarmSec = int.Parse(parameters[1]);
                ATStruct.PreAlarm = (SP1_Command_SKey.EPreAlarm)int.Parse(parameters[2]);
            }

            return ATStruct;
        }
    }
}
