/*
 * Builds a camera-image command for a device. The constructor stores the settings and marks the
 * request as a setting. ToATCommand joins "AT$", the command name looked up in DU1_CommandList,
 * "=" and the formatted settings.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region ====== AT Request Message - Get or Take Camera JPG File ======
    public class TU1_ATRequestMsg_GetCAM : TU1_ATRequestMsg
    {
        private SU1_Command_GetCAM BaseData;
        

        public TU1_ATRequestMsg_GetCAM(SU1_Command_GetCAM Value)
        {
            BaseData = Value;
            CommandType = ECommandType.U1_GetCAM;
            FRequestType = ERequestType.Setting;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public override string ToATCommand()
        {
            string ATcommand = "AT$";
            ATcommand += TU1_MsgParse.DU1_CommandList[(UInt16)ECommandType.U1_GetCAM];
            // The constructor sets Setting, so "=" and the settings are appended; any other
            // request type returns only "AT$" and the name.
            switch (FRequestType)
            {
                case ERequestType.Setting:
                    ATcommand = ATcommand + "=" + BaseData.DataToString();
                    break;
            }
            return ATcommand;
        }
    }
    #endregion
}
