/*
 * Parses AT-style request commands into typed structs, one class per command. Each constructor
 * records the message info, the raw bytes and the command type, and strips the 16-bit length field
 * for TCP and UDP. It then turns the rest into a string, splits it into values with
 * GetCommandValue and parses them by position into BaseData. DataToString formats BaseData, and
 * DataToStruct returns it. For other connection types the bytes are parsed with no length field
 * removed.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// Request that carries a modem id; on TCP and UDP the leading 16-bit length is read off the
    /// data before the value is parsed.
    /// </summary>
    public class TA1_ATRequestCommand_ModemID : TA1_ATRequestCommand
    {
        /// <summary>
        /// Keeps its default until the constructor parses a value.
        /// </summary>
        private SA1_Command_ModemID BaseData;

        public TA1_ATRequestCommand_ModemID(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            // Fmsg is assigned before the length is stripped, so it refers to the message as
            // received.
            Fmsg = data;
            CommandType = ECommandType.A1_ModemID;
            // Only tcp and udp carry the length prefix; for any other connection type FDataLength
            // keeps its default and the whole data is parsed.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // UInt16ConvertSequela takes data by ref, so the parse below sees the bytes
                    // after the length field.
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            // Only the first value is used; any later values are ignored.
            List<String> lstValue = TA1_ATRequestCommand.GetCommandValue(TByteArray.ConvertToString(data));
            // Throws if no value is present or the value is not an unsigned 64-bit number.
            BaseData.ModemID = UInt64.Parse(lstValue[0]);
        }

        /// <summary>
        /// Returns only the struct's text; the header fields such as FDataLength are not included.
        /// </summary>
        public override string DataToString()
        {
            String str = "";
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_ModemID DataToStruct()
        {
            return BaseData;
        }
    }

    public class TA1_ATRequestCommand_Getpds : TA1_ATRequestCommand
    {
        private SA1_Command_Getpds BaseData;

        /// <summary>
        /// No values are parsed, so DataToString reports the default struct.
        /// </summary>
        public TA1_ATRequestCommand_Getpds(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_Getpds;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // The length is still consumed so that FDataLength is set, even though the
                    // remaining bytes are not read.
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }
        }

        public override string DataToString()
        {
            String str = "";
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_Getpds DataToStruct()
        {
            return BaseData;
        }
    }

    public class TA1_ATRequestCommand_PDSR : TA1_ATRequestCommand
    {
        private SA1_Command_PDSR BaseData;

        /// <summary>
        /// Up to seven values are read, in the order Mode, MinimumTime, Distance, Destination,
        /// Schedule, Delay, TimeMultiplier.
        /// </summary>
        public TA1_ATRequestCommand_PDSR(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_PDSR;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            List<String> lstValue = TA1_ATRequestCommand.GetCommandValue(TByteArray.ConvertToString(data));
            // Values are taken by position, and values missing from the end keep their defaults;
            // unlike the response parser, there is no HeadingChange or IgnoreGPS here and the
            // later values are parsed as bytes.
            for (int i = 0; i < lstValue.Count; i++)
            {
                // Values past the seventh fall through the switch and are ignored. A value that
                // does not fit its type throws: a Distance of "300" fails, because Byte holds 0 to
                // 255.
                switch (i)
                {
                    case 0:
                        BaseData.Mode = Byte.Parse(lstValue[0]);
                        break;
                    case 1:
                        // MinimumTime is the only value here parsed as Int32, so it alone may
                        // exceed 255.
                        BaseData.MinimumTime = Int32.Parse(lstValue[1]);
                        break;
                    case 2:
                        BaseData.Distance = Byte.Parse(lstValue[2]);
                        break;
                    case 3:
                        BaseData.Destination = Byte.Parse(lstValue[3]);
                        break;
                    case 4:
                        BaseData.Schedule = Byte.Parse(lstValue[4]);
                        break;
                    case 5:
                        BaseData.Delay = Byte.Parse(lstValue[5]);
                        break;
                    case 6:
                        BaseData.TimeMultiplier = Byte.Parse(lstValue[6]);
                        break;
                }
            }
        }

        public override string DataToString()
        {
            String str = "";
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_PDSR DataToStruct()
        {
            return BaseData;
        }
    }

    public class TA1_ATRequestCommand_HB : TA1_ATRequestCommand
    {
        private SA1_Command_HeartBeat BaseData;

        public TA1_ATRequestCommand_HB(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_HeartBeat;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            List<String> lstValue = TA1_ATRequestCommand.GetCommandValue(TByteArray.ConvertToString(data));
            // Only the first value, Period, is read; an empty value list leaves Period at its
            // default.
            for (int i = 0; i < lstValue.Count; i++)
            {
                switch (i)
                {
                    case 0:
                        // Int32.Parse throws on text that is not a whole number, for example
                        // "1.5".
                        BaseData.Period = Int32.Parse(lstValue[0]);
                        break;
                }
            }
        }

        public override string DataToString()
        {
            String str = "";
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_HeartBeat DataToStruct()
        {
            return BaseData;
        }
    }

    public class TA1_ATRequestCommand_Fuel : TA1_ATRequestCommand
    {
        private SA1_Command_Fuel BaseData;

        public TA1_ATRequestCommand_Fuel(TA1_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.A1_Fuel;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            List<String> lstValue = TA1_ATRequestCommand.GetCommandValue(TByteArray.ConvertToString(data));
            for (int i = 0; i < lstValue.Count; i++)
            {
                switch (i)
                {
                    case 0:
                        // Only the exact string "0" turns fuel reporting off; any other value
                        // turns it on.
                        if (lstValue[0].CompareTo("0") == 0)
                            BaseData.Enable = false;
                        else BaseData.Enable = true;
                        break;
                    case 1:
                        // Time is read only when a second value is present; otherwise it keeps its
                        // default.
                        BaseData.Time = Int32.Parse(lstValue[1]);
                        break;
                }
            }
        }

        public override string DataToString()
        {
            String str = "";
            str += BaseData.DataToString();
            return str;
        }

        public SA1_Command_Fuel DataToStruct()
        {
            return BaseData;
        }
    }
}
