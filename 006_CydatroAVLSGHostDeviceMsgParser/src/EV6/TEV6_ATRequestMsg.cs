/*
 * Builds outgoing requests for EV6 devices in two forms: text commands that become ASCII bytes,
 * and raw binary commands passed through unchanged. Each subclass constructor sets CommandType to
 * FreeCommand or BinaryCommand so the two forms can be told apart. Text requests go through
 * Get_RequestMsg, which encodes whatever ToATCommand returns.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.EV6
{
    public abstract class TEV6_ATRequestMsg : TBaseMsg
    {
        protected ECommandType FCommandType = ECommandType.none;
        protected ERequestType FRequestType = ERequestType.Query;
        
        abstract public String ToATCommand();

        public ECommandType CommandType
        {
            set { FCommandType = value; }
            get { return FCommandType; }
        }

        public byte[] Get_RequestMsg()
        {
            // Encoding.ASCII turns any character above 0x7F into '?', so a command "AT+X=é" is
            // sent as "AT+X=?", one byte per character.
            byte[] reqdata = System.Text.Encoding.ASCII.GetBytes(ToATCommand());
            return reqdata;
        }


    }

    public class TEV6_ATRequestMsg_FreeCommand : TEV6_ATRequestMsg
    {
        private String FCommand;

        public TEV6_ATRequestMsg_FreeCommand(String Command)
        {
            // The string is stored as given and returned verbatim by ToATCommand; no line
            // terminator is added here.
            FCommand = Command;
            CommandType = ECommandType.FreeCommand;
        }

        public override string DataToString()
        {
            string sMsg = "";
            sMsg += FCommand.ToString();
            return sMsg;
        }

        public override string ToATCommand()
        {
            return FCommand;
        }

        
    }

    public class TEV6_ATRequestMsg_BinaryCommand : TEV6_ATRequestMsg
    {
        private byte[] FCommand;
        
        public TEV6_ATRequestMsg_BinaryCommand(byte[] Command)
        {
            // Keeps the caller's array itself, not a copy, so later changes to that array alter
            // the bytes returned by ToBinaryCommand.
            FCommand = Command;
            CommandType = ECommandType.BinaryCommand;
        }

        public override string DataToString()
        {
            string sMsg = "";
            sMsg += TByteArray.ConvertToString(FCommand);
            return sMsg;              
        }

        public override string ToATCommand()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public byte[] ToBinaryCommand()
        {
            return FCommand;
        }
    }
    
}
