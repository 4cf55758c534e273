/*
 * Builds a get-PDS command for a device. ToATCommand starts with "AT$" and the name from
 * DU1_CommandList, then appends "=" and Option, plus a duration and time fields only when a year
 * is set.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== GetPDS Request Command ======
    public class TU1_ATRequestMsg_Getpds : TU1_ATRequestMsg
    {
        private SU1_Command_Getpds BaseData;

        /// <summary>
        /// This constructor leaves BaseData at its defaults, so Year is 0 and ToATCommand appends
        /// only Option.
        /// </summary>
        public TU1_ATRequestMsg_Getpds()
        {
            FRequestType = ERequestType.Setting;
            CommandType = ECommandType.U1_Getpds;
        }

        public TU1_ATRequestMsg_Getpds(SU1_Command_Getpds Value)
        {
            BaseData = Value;
            FRequestType = ERequestType.Setting;
            CommandType = ECommandType.U1_Getpds;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public override string ToATCommand()
        {
            string ATcommand = "AT$";
            ATcommand += TU1_MsgParse.DU1_CommandList[(UInt16)ECommandType.U1_Getpds];
            switch (FRequestType)
            {
                
                case ERequestType.Setting:
                    ATcommand += "=";
                    ATcommand += BaseData.Option;
                    // For example, Option 2, Duration 10, Year 5, Month 1, Day 2, Hour 3 and
                    // Minute 4 add ",10,5,1,2,3,4" after "=2". A Year of 0 or less drops all six
                    // fields.
                    if (BaseData.Year > 0)
                    {
                        ATcommand = ATcommand + "," + BaseData.Duration + "," + BaseData.Year + "," + BaseData.Month + "," + BaseData.Day + "," + BaseData.Hour + "," + BaseData.Minute;
                    }
                    break;
            }
            return ATcommand;
        }

    }
    #endregion
}
