/*
 * Turns a raw A1 AT request into a typed command object. MakeATRequestCommand copies the bytes
 * into a buffer of at least 512 bytes and passes that buffer through UInt16ConvertSequela,
 * discarding its result. It then decodes the buffer with ConvertToString, pulls the key out with
 * GetCommandkey, and lets TA1_MsgParse.GetCommandType pick the subclass. The chosen subclass
 * receives the caller's original data, not the padded copy. GetCommandValue is the helper that
 * separates the arguments after the '='.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public abstract class TA1_ATRequestCommand : TBaseMsg
    {
        public Byte[] Fmsg;
        protected UInt16 FDataLength;

        protected ECommandType FCommandType = ECommandType.none;
        public TA1_ATRequestCommand()
        {
        }

        public static TA1_ATRequestCommand MakeATRequestCommand(TA1_MsgInfo msginfo, Byte[] data)
        { 
            // Data shorter than 512 bytes still yields a 512-byte buffer, and longer data keeps
            // its own length.
            Byte[] targetdata=new Byte[Math.Max(512, data.Length)];
            data.CopyTo(targetdata, 0);
            TByteArray.UInt16ConvertSequela(ref targetdata);

            string cmd = TByteArray.ConvertToString(targetdata);
            
            string cmdkey =GetCommandkey(cmd);
            switch (TA1_MsgParse.GetCommandType(cmdkey))
            { 
                case ECommandType.A1_ModemID:
                    return new TA1_ATRequestCommand_ModemID(msginfo, data);
                case ECommandType.A1_Getpds:
                    return new TA1_ATRequestCommand_Getpds(msginfo, data);
                case ECommandType.A1_PDSR:
                    return new TA1_ATRequestCommand_PDSR(msginfo,data);
                case ECommandType.A1_HeartBeat:
                    return new TA1_ATRequestCommand_HB(msginfo, data);
            }
            // Any key whose command type is not one of the four cases above returns null, so
            // callers must check for it.
            return null;
        }

        public static string GetCommandkey(string data)
        {
            string keyvalue = "";
            // A key exists only when the character at index 2 is '$'. The key runs from index 3 to
            // the first '=', or to the end if there is none. For example, "AT$PDSR=1" gives
            // "PDSR", "AT$MODEMID" gives "MODEMID", and "AT$" gives an empty string.
            if (data.Length > 2 && data[2] == '$')
            {
                int i = data.IndexOf("=");
                if (i > 2)
                {
                    keyvalue = data.Substring(3, i - 3);
                    return keyvalue;
                }
                else if (data.Length > 3)
                {
                    keyvalue = data.Substring(3);
                    return keyvalue;
                }
            }
            return "";
        }

        public static List<string> GetCommandValue(string data)
        {
            string keyvalue = "";
            // With no '=', IndexOf returns -1, so i becomes 0 and the whole string is passed on.
            // For example, "AT$PDSR=1,2" passes "1,2" to divideSring with a comma separator.
            int i = data.IndexOf("=")+1;
            keyvalue = data.Substring(i, data.Length - i);


            return TByteArray.divideSring(keyvalue, ",");
        }

        public ECommandType CommandType
        {
            get
            {
                return FCommandType;
            }
            set
            {
                FCommandType = value;
            }        
        }

    }
 }
