/*
 * Request-command wrappers for U1EPA devices. Each constructor stores the message info and raw
 * bytes and sets its CommandType. For tcp and udp connections it then reads a length field, and
 * all but the Getpds wrapper go on to parse the values from GetCommandValue into a private
 * settings struct. DataToString hands off to that struct's own text form and DataToStruct returns
 * it. Because the struct is private and is filled only in the constructor, nothing in these
 * classes changes it afterwards.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_ATRequestCommand_Getpds : TU1EPA_ATRequestCommand
    {
        private SU1EPA_Command_Getpds BaseData;
        /// <summary>
        /// Unlike the other constructors, this one parses no values from the payload, so BaseData
        /// keeps its default field values.
        /// </summary>
        public TU1EPA_ATRequestCommand_Getpds(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            this.Fmsg = data;
            CommandType = ECommandType.U1EPA_Getpds;

            // data is passed by ref to UInt16ConvertSequela, so the parsing that follows sees
            // whatever array that call leaves in data. If the call points data at another array,
            // Fmsg still holds the one received. Other connection types skip this step and leave
            // FDataLength unset here.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }
        }

        public override string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += BaseData.DataToString();
            return HexPDUStr;
        }
        
        public SU1EPA_Command_Getpds DataToStruct()
        {
            return BaseData;
        }

    }
    public class TU1EPA_ATRequestCommand_PDSR : TU1EPA_ATRequestCommand
    {
        private SU1EPA_Command_PDSR BaseData;
        public TU1EPA_ATRequestCommand_PDSR(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            this.Fmsg = data;
            CommandType = ECommandType.U1EPA_PDSR;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            // The case labels come from EU1EPA_PDSR_Postion, while the reads use fixed indexes 0
            // to 8, so each label must equal its index. Fewer than nine values leave the later
            // fields at their defaults, and extra values are ignored.
            List<string> lstvalue = GetCommandValue(TByteArray.ConvertToString(data));
            for (int i = 0; i < lstvalue.Count; i++)
            {
                switch (i)
                {
                    case (int)EU1EPA_PDSR_Postion.Mode:
                        BaseData.Mode = Convert.ToByte(lstvalue[0]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.MinimumTime:
                        BaseData.MinimumTime = Convert.ToInt32(lstvalue[1]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.Distance:
                        // Distance, Delay and TimeMultiplier are parsed with Convert.ToByte, so
                        // text above 255 throws OverflowException and the constructor fails.
                        BaseData.Distance = Convert.ToByte(lstvalue[2]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.HeadingChange:
                        BaseData.HeadingChange = Convert.ToByte(lstvalue[3]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.Destination:
                        BaseData.Destination = Convert.ToByte(lstvalue[4]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.Reserve:
                        BaseData.Reserve = Convert.ToByte(lstvalue[5]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.Delay:
                        BaseData.Delay = Convert.ToByte(lstvalue[6]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.TimeMultiplier:
                        BaseData.TimeMultiplier = Convert.ToByte(lstvalue[7]);
                        break;
                    case (int)EU1EPA_PDSR_Postion.IgnoreGPS:
                        // Only the exact text 1 sets IgnoreGPS; any other value, including "true",
                        // gives false.
                        BaseData.IgnoreGPS = (lstvalue[8] == "1" ? true : false);
                        break;
                }
            }

        }

        public override string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += BaseData.DataToString();
            return HexPDUStr;
        }

        public SU1EPA_Command_PDSR DataToStruct()
        {
            return BaseData;
        }
    }
    public class TU1EPA_ATRequestCommand_HB : TU1EPA_ATRequestCommand
    {
        private SU1EPA_Command_HeartBeat BaseData;
        public TU1EPA_ATRequestCommand_HB(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_HeartBeat;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            List<string> lstvalue = GetCommandValue(TByteArray.ConvertToString(data));

            // Only the Period position is read; any further values in the list fall through the
            // switch unused.
            for (int i = 0; i < lstvalue.Count; i++)
            {
                switch (i)
                {
                    case (int)EU1EPA_HB_Postion.Period:
                        BaseData.Period = Convert.ToInt32(lstvalue[0]);
                        break;
                }
            }
        }

        public override string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += BaseData.DataToString();
            return HexPDUStr;
        }

        public SU1EPA_Command_HeartBeat DataToStruct()
        {
            return BaseData;
        }
    }

    public class TU1EPA_ATRequestCommand_Fuel : TU1EPA_ATRequestCommand
    {
        private SU1EPA_Command_Fuel BaseData;

        public TU1EPA_ATRequestCommand_Fuel(TU1EPA_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;
            CommandType = ECommandType.U1EPA_Fuel;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            List<string> lstvalue = GetCommandValue(TByteArray.ConvertToString(data));

            for (int i = 0; i < lstvalue.Count; i++)
            {
                switch (i)
                {
                    case (int)EU1EPA_Fuel_Postion.Enable:
                        // Enable is false only when the text is exactly 0; any other text, even an
                        // empty one, turns it on.
                        if (lstvalue[(int)EU1EPA_Fuel_Postion.Enable].CompareTo("0") == 0)
                            BaseData.Enable = false;
                        else
                            BaseData.Enable = true;
                        break;
                    
                    case (int)EU1EPA_Fuel_Postion.Time:
                        // Convert.ToInt32 throws FormatException on non-numeric text, so a
                        // malformed Time field fails the whole constructor.
                        BaseData.Time = Convert.ToInt32(lstvalue[(int)EU1EPA_Fuel_Postion.Time]);
                        break;
                }
            }
        }

        public override string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += BaseData.DataToString();
            return HexPDUStr;
        }

        public SU1EPA_Command_Fuel DataToStruct()
        {
            return BaseData;
        }

    }
}
