/*
 * Turns the AT replies a device sends for its settings commands into typed command records. Each
 * constructor stores the message info and the raw bytes, sets its command type, decodes the bytes
 * to text according to the connection type, and passes that text to its class's static Parser.
 * Every Parser except the one in TP1_ATResponseMsg_GF removes a leading '$', takes the value text
 * from the inherited GetCommandValue, splits it on commas and fills the record by position.
 * DataToStruct returns the parsed record, and DataToString uses the record's own DataToString,
 * joined with spaces when there is an array of records.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    //SET_GF Command Parser
    public class TP1_ATResponseMsg_SGF : TP1_ATResponseMsg
    {
        /// <summary>
        /// Set once by the constructor and then only read; DataToStruct returns it as it is.
        /// </summary>
        private SP1_Command_SGF BaseData;

        /// <summary>
        /// tcp and udp payloads are decoded as ASCII, and sms and console payloads as UTF-16
        /// little-endian; any other connection type leaves ATCommand empty, and that empty string
        /// is what reaches Parser.
        /// </summary>
        public TP1_ATResponseMsg_SGF(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_SGF;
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
            // Parsing runs right away, so a bad numeric field makes the constructor itself throw
            // from Int32.Parse instead of deferring the failure to a later call.
            this.BaseData = TP1_ATResponseMsg_SGF.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_SGF DataToStruct()
        {
            return BaseData;
        }

        #region CommandKey

        /// <summary>
        /// Needs at least three comma fields, read as radius, delay and destination in that order;
        /// extra fields are ignored, and with fewer fields the new record is returned untouched.
        /// For the value text "100,5,1" the record gets Radius 100, Delay 5 and Destination 1.
        /// </summary>
        static public SP1_Command_SGF Parser(string ATCommand)
        {
            // Because of the Length > 1 check, a lone "$" is not cut; text without a leading '$'
            // goes to GetCommandValue unchanged.
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_SGF Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_SGF();

          List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
          if(ParsedString.Count >= 3)
          {
            // Int32.Parse uses the current culture and throws FormatException on a blank or
            // non-numeric field, so one bad field rejects the whole reply.
            Result.Radius = Int32.Parse(ParsedString[0]);
            Result.Delay = Int32.Parse(ParsedString[1]);
            Result.Destination = Int32.Parse(ParsedString[2]);
          }
          
            return Result;
        }
        #endregion

    }

    public class TP1_ATResponseMsg_SGFSet : TP1_ATResponseMsg
    {
        private SP1_Command_SGFSet BaseData;

        public TP1_ATResponseMsg_SGFSet(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_SGFSet;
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
            this.BaseData = TP1_ATResponseMsg_SGFSet.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_SGFSet DataToStruct()
        {
            return BaseData;
        }

        #region CommandKey

        /// <summary>
        /// Needs two fields, a mode number and then a seconds count; any further fields are
        /// ignored.
        /// </summary>
        static public SP1_Command_SGFSet Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_SGFSet Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_SGFSet();

            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            if (ParsedString.Count >= 2)
            {
                // The cast to EMode does no range check, so an undefined number such as 9 is
                // stored as it is rather than rejected.
                Result.Mode = (SP1_Command_SGFSet.EMode)Int32.Parse(ParsedString[0]);
                Result.sec = Int32.Parse(ParsedString[1]);
            }
            return Result;
        }
        #endregion

    }

    //SET_HB Command Parser
    public class TP1_ATResponseMsg_HB : TP1_ATResponseMsg
    {
        private SP1_Command_HB BaseData;

        public TP1_ATResponseMsg_HB(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_HB;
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
            this.BaseData = TP1_ATResponseMsg_HB.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_HB DataToStruct()
        {
            return BaseData;
        }

        #region CommandKey

        /// <summary>
        /// Reads the period first and then the forced flag; the value text "60,1" gives Period 60
        /// and Forced (EForced)1, and with fewer than two fields the record keeps its initial
        /// values.
        /// </summary>
        static public SP1_Command_HB Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_HB Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_HB();

            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            if (ParsedString.Count >= 2)
            {
                Result.Period = Int32.Parse(ParsedString[0]);
                // As with the other enum casts, any integer is accepted here, including values
                // that EForced does not define.
                Result.Forced = (SP1_Command_HB.EForced)Int32.Parse(ParsedString[1]);
            }
            return Result;
        }
        #endregion

    }

    //SET_ALT Parser
    public class TP1_ATResponseMsg_ALT : TP1_ATResponseMsg
    {
        private SP1_Command_ALT BaseData;

        public TP1_ATResponseMsg_ALT(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_ALT;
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
            this.BaseData = TP1_ATResponseMsg_ALT.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_ALT DataToStruct()
        {
            return BaseData;
        }

        #region Parser

        /// <summary>
        /// Needs four fields, read in the order mode, calibration mode, height and pressure; the
        /// first two are cast to enums without a range check.
        /// </summary>
        static public SP1_Command_ALT Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_ALT Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_ALT();

            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            // All four fields must be present; a reply with three fields gives a record with none
            // of them set, not a partially filled one.
            if (ParsedString.Count >= 4)
            {
                Result.Mode = (SP1_Command_ALT.EMode)Int32.Parse(ParsedString[0]);
                Result.CalibrateMode = (SP1_Command_ALT.ECalibrateMode)Int32.Parse(ParsedString[1]);
                Result.Height = Int32.Parse(ParsedString[2]);
                Result.Pressure = Int32.Parse(ParsedString[3]);
            }
            return Result;
        }
        #endregion

    }

    // SET_POWERONBD_PARSER
    public class TP1_ATResponseMsg_PWON : TP1_ATResponseMsg
    {
        private SP1_Command_PWON BaseData;

        public TP1_ATResponseMsg_PWON(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_PWON;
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
            this.BaseData = TP1_ATResponseMsg_PWON.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_PWON DataToStruct()
        {
            return BaseData;
        }

        #region Parser

        /// <summary>
        /// Two fields, a mode number and a destination byte.
        /// </summary>
        static public SP1_Command_PWON Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_PWON Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_PWON();

            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            if (ParsedString.Count >= 2)
            {
                Result.Mode = (SP1_Command_PWON.EMode)Int32.Parse(ParsedString[0]);
                // Byte.Parse limits the destination to 0–255; a value such as 300 throws
                // OverflowException instead of wrapping around.
                Result.Destination = Byte.Parse(ParsedString[1]);
            }
            return Result;
        }
        #endregion

    }

    // SET_AGPSBD Parser
    public class TP1_ATResponseMsg_AGPS : TP1_ATResponseMsg
    {
        private SP1_Command_AGPS BaseData;

        public TP1_ATResponseMsg_AGPS(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_AGPS;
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
            this.BaseData = TP1_ATResponseMsg_AGPS.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_AGPS DataToStruct()
        {
            return BaseData;
        }

        #region CommandKey

        /// <summary>
        /// The coordinates are parsed with the invariant culture, so "37.5" is 37.5 under any
        /// culture.
        /// </summary>
        static public SP1_Command_AGPS Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_AGPS Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_AGPS();

            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            // Four fields: mode, latitude, longitude and update time. Only the two coordinates may
            // have a fractional part, and the mode and update time must be whole numbers.
            if (ParsedString.Count >= 4)
            {
                Result.Mode = (SP1_Command_AGPS.EMode)Int32.Parse(ParsedString[0]);
                Result.Latitude = float.Parse(ParsedString[1], System.Globalization.CultureInfo.InvariantCulture);
                Result.Longitude = float.Parse(ParsedString[2], System.Globalization.CultureInfo.InvariantCulture);
                Result.UpdateTime = Int32.Parse(ParsedString[3]);
            }
            return Result;
        }
        #endregion

    }

    // SET_GPS_MSGBD Parser
    public class TP1_ATResponseMsg_GPSMSG : TP1_ATResponseMsg
    {
        private SP1_Command_GPSMSG BaseData;

        public TP1_ATResponseMsg_GPSMSG(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_GPSMSG;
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
            this.BaseData = TP1_ATResponseMsg_GPSMSG.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_GPSMSG DataToStruct()
        {
            return BaseData;
        }

        #region Parser

        /// <summary>
        /// Uses the same mode-plus-destination layout as the PWON reply, with the same 0–255 limit
        /// on Destination.
        /// </summary>
        static public SP1_Command_GPSMSG Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_GPSMSG Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_GPSMSG();

            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            if (ParsedString.Count >= 2)
            {
                Result.Mode = (SP1_Command_GPSMSG.EMode)Int32.Parse(ParsedString[0]);
                Result.Destination = Byte.Parse(ParsedString[1]);
            }
            return Result;
        }
        #endregion

    }

    //SET_GPS1BD Parser
    public class TP1_ATResponseMsg_GPS1 : TP1_ATResponseMsg
    {
        private SP1_Command_GPS1 BaseData;

        public TP1_ATResponseMsg_GPS1(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_GPS1;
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
            this.BaseData = TP1_ATResponseMsg_GPS1.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            Result += BaseData.DataToString();
            return Result;
        }

        public SP1_Command_GPS1 DataToStruct()
        {
            return BaseData;
        }

        #region Parser

        static public SP1_Command_GPS1 Parser(string ATCommand)
        {
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            SP1_Command_GPS1 Result;
            string CommandValue = GetCommandValue(ATCommand);
            Result = new SP1_Command_GPS1();

            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            if (ParsedString.Count >= 2)
            {
                // ModemID is parsed as an unsigned 64-bit number, so a negative value or one with
                // a fractional part throws.
                Result.ModemID = UInt64.Parse(ParsedString[0]);
                // The time must match the format exactly: a four-digit year and then two digits
                // each for month, day, hour, minute and second, with no separators. The null
                // provider selects the current culture's format info, and the resulting DateTime
                // has an unspecified Kind.
                Result.Time = DateTime.ParseExact(ParsedString[1], "yyyyMMddHHmmss", null);
            }
            return Result;
        }
        #endregion

    }
  
    //SET_PDSR Parser
    public class TP1_ATResponseMsg_PDSR : TP1_ATResponseMsg
    {
        private SP1_Command_PDSR BaseData;

        public TP1_ATResponseMsg_PDSR(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_PDSR;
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
            this.BaseData = TP1_ATResponseMsg_PDSR.Parser(ATCommand);
        }

        public override string DataToString()
        {
            // Returns the record's text directly; the result is the same as the concatenation onto
            // an empty string used by the other classes.
            return BaseData.DataToString();
        }

        public SP1_Command_PDSR DataToStruct()
        {
            return BaseData;
        }

        #region Parser

        /// <summary>
        /// Needs six fields: mode and destination are bytes limited to 0–255, and minimum time,
        /// distance, time multiplier and the ignore-GPS value are 32-bit integers. Creating the
        /// record before the '$' check has no effect on the result.
        /// </summary>
        static public SP1_Command_PDSR Parser(string ATCommand)
        {
            
            SP1_Command_PDSR Result;
            Result = new SP1_Command_PDSR();
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);
            string CommandValue = GetCommandValue(ATCommand);
            List<string> ParsedString = TByteArray.divideSring(CommandValue, ",");
            if (ParsedString.Count >= 6)
            {
                Result.Mode = Byte.Parse(ParsedString[0]);
                Result.MinimumTime = Int32.Parse(ParsedString[1]);
                Result.Distance = Int32.Parse(ParsedString[2]);
                Result.Destination = Byte.Parse(ParsedString[3]);
                Result.TimeMultiplier = Int32.Parse(ParsedString[4]);
                Result.IgnoreGPS = Int32.Parse(ParsedString[5]);
            }
            return Result;
        }
        #endregion

    }
    
    //SET_GF Parser
    public class TP1_ATResponseMsg_GF : TP1_ATResponseMsg
    {
        /// <summary>
        /// Parser returns ToArray of a list, so this holds an empty array rather than null when no
        /// line qualifies.
        /// </summary>
        private SP1_Command_GF[] BaseData;

        public TP1_ATResponseMsg_GF(TP1_MsgInfo msginfo, byte[] data)
        {
            this.MsgInfo = msginfo;
            this.Fmsg = data;
            this.CommandType = ECommandType.P1_GF;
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
            this.BaseData = TP1_ATResponseMsg_GF.Parser(ATCommand);
        }

        public override string DataToString()
        {
            string Result = "";
            for (int i = 0; i < this.BaseData.Length; i++)
            {
                // The guard puts a single space between entries and none before the first, so
                // three entries give "a b c" and no entries give an empty string.
                if (Result != "") Result += " ";
                Result += this.BaseData[i].DataToString();
            }
            return Result;
        }

        public SP1_Command_GF[] DataToStruct()
        {
            return BaseData;
        }

        #region Parser

        /// <summary>
        /// Unlike the single-record parsers, this one first splits the whole text into lines and
        /// then parses each line as its own geofence record.
        /// </summary>
        static public SP1_Command_GF[] Parser(string ATCommand)
        {
            SP1_Command_GF[] Result = null;
            if (ATCommand.Length > 1 && ATCommand[0].Equals('$'))
                TByteArray.CutString(ref ATCommand, 1);

            // The separator is the string that ConvertToString builds from byte 10, so each piece
            // is one line of the reply.
            List<string> ParsedString = TByteArray.divideSring(ATCommand, TByteArray.ConvertToString(new byte[] { 10 }));
            List<SP1_Command_GF> GeoFenceAry = new List<SP1_Command_GF>();
            for (int i = 0; i < ParsedString.Count; i++)
            {
                // The split removes the separator, so it is added back to each piece before
                // GetCommandValue reads it.
                ParsedString[i] += TByteArray.ConvertToString(new byte[] { 10 });
                List<string> CommandValue = TByteArray.divideSring(GetCommandValue(ParsedString[i]), ",");
                // Exactly ten fields are required; a line with nine or eleven fields is skipped
                // without any error, so the array can hold fewer entries than there are lines.
                if (CommandValue.Count == 10)
                {
                    SP1_Command_GF TmpGF = new SP1_Command_GF();
                    TmpGF.Index = Int32.Parse(CommandValue[0]);
                    TmpGF.Type = Int32.Parse(CommandValue[1]);
                    TmpGF.Latitude = float.Parse(CommandValue[2], System.Globalization.CultureInfo.InvariantCulture);
                    TmpGF.Longitude = float.Parse(CommandValue[3], System.Globalization.CultureInfo.InvariantCulture);
                    TmpGF.Entry_Radius = Int32.Parse(CommandValue[4]);
                    TmpGF.Exit_Radius = Int32.Parse(CommandValue[5]);
                    TmpGF.Destination = Byte.Parse(CommandValue[6]);
                    TmpGF.Delay = Int32.Parse(CommandValue[7]);
                    // The name is stored as raw text without trimming; it cannot contain a comma,
                    // because a comma would change the field count and cause the line to be
                    // skipped.
                    TmpGF.GeoFenceName = CommandValue[8];
                    TmpGF.ReportType = Byte.Parse(CommandValue[9]); 
                    GeoFenceAry.Add(TmpGF);
                }
            }
            Result = GeoFenceAry.ToArray();

            return Result;
        }
        #endregion

    }



}
