/*************************************************************
 * file : TU1EPA_ATRequestCommand_ModemID.cs
 * desc : $ModemID=?  혹은 $ModemID 커맨드에 대해서 일괄적으로 처리하는 클래스
 ************************************************************/
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    /// <summary>
    /// 
    /// </summary>
    public class TU1EPA_ATRequestCommand_ModemID : TU1EPA_ATRequestCommand
    {

        /// <summary>
        /// 
        /// </summary>
        private SU1EPA_Command_ModemID BaseData;
      
        /// <summary>
        /// 
        /// </summary>
        /// <param name="msginfo"></param>
        /// <param name="data"></param>
        public TU1EPA_ATRequestCommand_ModemID(TU1EPA_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            Fmsg = data;

            CommandType = ECommandType.U1EPA_ModemID;

            // For TCP and UDP, a 16-bit length is read from the front of data by reference before
            // the text is decoded. SMS and console bodies have no length prefix.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                    break;
            }

            List<string> commands;
            commands = TU1EPA_ATRequestCommand.GetCommandValue(TU1EPA_MsgParse.ConvertToString(data, msginfo.ConnectionType));

            // The first value is taken as the modem ID. A non-numeric value, as in the query form, leaves it unset.
            UInt64 modemId;
            if (UInt64.TryParse(commands[0], out modemId))
                BaseData.ModemID = modemId;

        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public override string DataToString()
        {
            string str;

            str = "";
            str += BaseData.DataToString();

            return str;
        }
        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public SU1EPA_Command_ModemID DataToStruct()
        {
            return BaseData;
        }

    }
}
