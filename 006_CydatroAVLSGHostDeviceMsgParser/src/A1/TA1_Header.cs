/*
 * Reads the fixed front part of an incoming A1 message and classifies it. GetInstance picks the
 * subclass by connection type. tcp and udp get a four-byte binary header; sms and console keep the
 * whole message as UTF-16 text and classify it by its comma fields; system reads an error code
 * from the first byte; any other type yields null. Callers use GetMsgType to choose how to parse
 * the rest and GetHeadSize to know how many bytes the header takes, which is zero for the text and
 * system forms. TA1_Header_SMS also pulls the key and value out of a "$KEY=value" AT command line.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public abstract class TA1_Header
    {
        /// <summary>
        /// Set by each subclass constructor and exposed read-only through HeadeType.
        /// </summary>
        protected EHeadeType FHeadeType;

        public abstract int GetHeadSize();

        public abstract string DataToString();

        public abstract byte[] DataToBytes();

        public abstract TMsgType GetMsgType();

        public EHeadeType HeadeType
        {
            get { return FHeadeType; }
        }

        public static TA1_Header GetInstance(byte[] data, EMsgConnectionType ConnectionType)
        {
            switch (ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    TA1_Header_GPRS hhh = new TA1_Header_GPRS(data);
                    return hhh;
                case EMsgConnectionType.sms:
                    return new TA1_Header_SMS(data);
                case EMsgConnectionType.console:
                    return new TA1_Header_Console(data);
                case EMsgConnectionType.system:
                    return new TA1_Header_System(data);
            }
            // Reached for any connection type not listed above, so callers receive null.
            return null;
        }
    }

    public class TA1_Header_GPRS : TA1_Header
    {
        public UInt16 FTransactionID;
        public Byte FMesEncoding;
        public Byte FMessageType;

        public TA1_Header_GPRS(byte[] msg)
        {
            FHeadeType = EHeadeType.A1_GPRS;
            // Read in the same order that DataToBytes writes them: two ID bytes, then encoding,
            // then type.
            FTransactionID = TByteArray.UInt16ConvertSequela(ref msg);
            FMesEncoding = TByteArray.ByteConvert(ref msg);
            FMessageType = TByteArray.ByteConvert(ref msg);
        }

        /// <summary>
        /// Two transaction-ID bytes plus one encoding byte and one message-type byte.
        /// </summary>
        public static Int32 HeadSize
        {
            get
            {
                return 4;
            }
        }

        public override int GetHeadSize()
        {
            return HeadSize;
        }

        public override TMsgType GetMsgType()
        {
            // The (encoding, type) pair picks the kind: (1,0) request, (1,1) response, (0,2)
            // position, (0,3) acknowledgement, (2,2) text, (1,4) error response. Any pair not
            // listed, (0,0) included, gives none.
            if ((FMesEncoding == 1) && (FMessageType == 0))
                return new TA1_MsgType(EMsgType.A1_RequestMsg);
            else if ((FMesEncoding == 1) && (FMessageType == 1))
                return new TA1_MsgType(EMsgType.A1_ResponseMsg);
            else if ((FMesEncoding == 0) && (FMessageType == 2))
                return new TA1_MsgType(EMsgType.A1_PositionMsg);
            else if ((FMesEncoding == 0) && (FMessageType == 3))
                return new TA1_MsgType(EMsgType.A1_Acknowledgement);
            else if ((FMesEncoding == 2) && (FMessageType == 2))
                return new TA1_MsgType(EMsgType.A1_TextMsg);
            else if ((FMesEncoding == 3) && (FMessageType == 2))
                return new TA1_MsgType(EMsgType.A1_Garmin);
            else if ((FMesEncoding == 1) && (FMessageType == 4))
                return new TA1_MsgType(EMsgType.A1_ErrorResponse);
            else
                return new TA1_MsgType(EMsgType.none);
        }

        public override string DataToString()
        {
            string str = "";
            str = str + FTransactionID.ToString() + ",";
            str = str + FMesEncoding.ToString() + ",";
            str += FMessageType.ToString();
            return str;
        }

        public override byte[] DataToBytes()
        {
            // The two ID bytes are swapped so that on a little-endian host the ID goes out high
            // byte first: ID 0x1234 becomes 12 34.
            byte[] buff = BitConverter.GetBytes(FTransactionID);
            byte[] data = new byte[4];
            data[0] = buff[1];
            data[1] = buff[0];
            data[2] = FMesEncoding;
            data[3] = FMessageType;
            return data;
        }

        /// <summary>
        /// Only the two lowest bytes of TransID are used, so 65537 becomes ID 1 on a little-endian
        /// host. Types other than the three handled leave encoding and type at 0, which GetMsgType
        /// reads as none.
        /// </summary>
        public static TA1_Header MakeHeader(ulong TransID, EMsgType type)
        {
            byte[] idbuff = BitConverter.GetBytes(TransID);
            byte[] data = new byte[4];
            switch (type)
            {
                case EMsgType.A1_RequestMsg:
                    data[0] = idbuff[1];
                    data[1] = idbuff[0];
                    data[2] = 1;
                    data[3] = 0;
                    break;
                case EMsgType.A1_Acknowledgement:
                    data[0] = idbuff[1];
                    data[1] = idbuff[0];
                    data[2] = 0;
                    data[3] = 3;
                    break;
                case EMsgType.A1_TextMsg:
                    data[0] = idbuff[1];
                    data[1] = idbuff[0];
                    data[2] = 2;
                    data[3] = 2;
                    break;
            }
            return new TA1_Header_GPRS(data);
        }
    }

    public class TA1_Header_SMS : TA1_Header
    {
        private String FMsg;

        public TA1_Header_SMS(byte[] msg)
        {
            FHeadeType = EHeadeType.A1_SMS;
            // The whole message is kept as text, since this form has no binary header.
            FMsg = System.Text.Encoding.Unicode.GetString(msg);
        }

        public override int GetHeadSize()
        {
            return 0;
        }

        public override TMsgType GetMsgType()
        {
            List<String> lstValue = TByteArray.divideSring(FMsg, ",");
            if (lstValue.Count > 0)
            {
                // A first comma field of exactly ten characters, as in "0123456789,...", marks a
                // position report; anything else, empty text included, is treated as a reply.
                if (lstValue[0].Length == 10)
                    return new TA1_MsgType(EMsgType.A1_PositionMsg);
                else return new TA1_MsgType(EMsgType.A1_ResponseMsg);
            }
            else return new TA1_MsgType(EMsgType.A1_ResponseMsg);
        }

        public override byte[] DataToBytes()
        {
            return new byte[0];
        }

        public override string DataToString()
        {
            return "";
        }

        /// <summary>
        /// Get command key in AT command
        /// </summary>
        /// <param name="data">AT Command</param>
        /// <returns>Command Key</returns>
        public static string GetCommandkey(string data)
        {
            string result = "";
            // An empty string throws here because data[0] is read first. beginindex > 1 requires
            // at least one character between '$' and '=': "$APN=x" gives "APN", while "$=x" gives
            // "".
            if (data[0] == '$')
            {
                int beginindex;
                beginindex = data.IndexOf("=");

                if (beginindex > 1)
                {
                    result = data.Substring(1, beginindex - 1);
                    return result;
                }
            }
            return "";
        }

        /// <summary>
        /// Get command value in AT command
        /// </summary>
        /// <param name="data">AT Command</param>
        /// <returns>Command Value</returns>
        public static string GetCommandValue(string data)
        {
            string result = "";
            int startindex, cr, lf;
            // With no '=', startindex is -1 and becomes 0 below, so "OK\r\n" yields "OK".
            startindex = data.IndexOf("=");

            byte[] b = { 0x0D };
            byte[] t = { 0x0A };

            cr = data.IndexOf(TByteArray.ConvertToString(b));
            lf = data.IndexOf(TByteArray.ConvertToString(t));
            // A value is returned only when the first carriage return comes after the '=' and is
            // directly followed by a line feed; "$APN=a,b\r\n" gives "a,b", while text without
            // that CR LF pair gives "".
            if (cr > startindex && cr + 1 == lf)
            {
                startindex = startindex + 1;

                result = (data.Substring(startindex, cr - startindex));
                return result;
            }
            return "";
        }

    }

    public class TA1_Header_System : TA1_Header
    {
        private EErrorType FErrorType;

        public EErrorType ErrorType
        {
            get { return FErrorType; }
        }

        public TA1_Header_System(byte[] data)
        {
            FHeadeType = EHeadeType.A1_System;
            // Codes 1 to 3 map to connection, communication and message errors; any other code
            // leaves the enum default, and empty data throws.
            switch (data[0])
            {
                case 1:
                    FErrorType = EErrorType.Connection;
                    break;
                case 2:
                    FErrorType = EErrorType.Communication;
                    break;
                case 3:
                    FErrorType = EErrorType.Message;
                    break;
            }
        }

        public override int GetHeadSize()
        {
            return 0;
        }

        public override TMsgType GetMsgType()
        {
            return new TA1_MsgType(EMsgType.A1_ErrorResponse);
        }

        public override byte[] DataToBytes()
        {
            return new byte[0];
        }

        public override string DataToString()
        {
            return "";
        }
    }

    public class TA1_Header_Console : TA1_Header
    {
        private String FMsg;

        public TA1_Header_Console(byte[] msg)
        {
            FHeadeType = EHeadeType.A1_Console;
            FMsg = System.Text.Encoding.Unicode.GetString(msg);
        }

        public override int GetHeadSize()
        {
            return 0;
        }

        public override TMsgType GetMsgType()
        {
            List<String> lstValue = TByteArray.divideSring(FMsg, ",");
            // Exactly fifteen comma fields mark a position report; any other count is treated as a
            // reply.
            if (lstValue.Count == 15)
            {
                return new TA1_MsgType(EMsgType.A1_PositionMsg);
            }
            return new TA1_MsgType(EMsgType.A1_ResponseMsg);
        }

        public override byte[] DataToBytes()
        {
            return new byte[0];
        }

        public override string DataToString()
        {
            return "";
        }
    }


}
