/*
 * Builds the text of an outgoing device command and turns it into bytes for a given link.
 * Subclasses supply the text through ToATCommand, and Get_RequestMsg and ToBinary both call it and
 * encode it with the caller's Encoding. Only the console link gets CR LF appended. The static
 * helpers split a '$KEY=value' string into its key and value, and GetCommandType maps the key to a
 * command type through TU1EPA_MsgParse.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public abstract class TU1EPA_ATRequestMsg : TBaseMsg
    {
        protected ECommandType FCommandType = ECommandType.none;
        protected ERequestType FRequestType = ERequestType.Query;
        public TU1EPA_ATRequestMsg()
        {
        }

        public ECommandType CommandType
        {
            get { return FCommandType; }
            set { FCommandType = value; }
        }

        public static ECommandType GetCommandType(string command)
        {
            string strCommand = GetCommandkey(command);
            return TU1EPA_MsgParse.GetCommandType(strCommand);
        }

        /// <summary>
        /// Takes the text after the first '$', then keeps what comes before the first '='. Example:
        /// "AT$APN=net" becomes "APN=net", where '=' is at 3, so the result is "APN". Text with no
        /// '$', text with no '=', or a one-letter key ("$A=1", with '=' at 1) all give an empty
        /// string.
        /// </summary>
        public static string GetCommandkey(string command)
        {
            string strResult = "";
            int index = command.IndexOf("$");
            if ( index > -1 )
            {
                strResult = command.Substring(index + 1, command.Length - (index + 1));
            }
            index = strResult.IndexOf("=");
            if (index > 1)
            {
                strResult = strResult.Substring(0, index);
                return strResult;
            }
            else
                return "";
        }

        /// <summary>
        /// Returns everything after the first '=', so "$APN=net" gives "net". Text without '='
        /// gives an empty result.
        /// </summary>
        public static string GetCommandValue(string command)
        {
            if (command == "") return "";

            string strResult = "";
            int index = command.IndexOf("=");
            if (index >= 0 && command.Length >= 2)
            {
                strResult = command.Substring(index + 1);
                return strResult;
            }
            return "";
        }

        /// <summary>
        /// Connection types not listed below return null, so callers must check the result before
        /// sending.
        /// </summary>
        public byte[] Get_RequestMsg(EMsgConnectionType type, Encoding TextEncoding)
        {
            byte[] result;
            switch (type)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    result = TextEncoding.GetBytes(ToATCommand());
                    return result;
                case EMsgConnectionType.sms:
                    result = TextEncoding.GetBytes(ToATCommand());
                    return result;
                case EMsgConnectionType.console:
                    String strCmd = ToATCommand();
                    result = TextEncoding.GetBytes(strCmd);
                    byte[] byRequestMsg = new byte[result.Length + 2];
                    result.CopyTo(byRequestMsg, 0);
                    // Console requests end with CR LF (0x0d 0x0a), so a three-byte command becomes
                    // five bytes.
                    byRequestMsg[result.Length] = 0x0d;
                    byRequestMsg[result.Length + 1] = 0x0a;
                    return byRequestMsg;
                default:
                    return null;
            }
        }

        public virtual byte[] ToBinary(Encoding TextEncoding)
        {
            string strCmd = this.ToATCommand();
            byte[] byCmd = TextEncoding.GetBytes(strCmd);
            return byCmd;
        }
        public abstract string ToATCommand();
    }
}
