/*
 * Reads the leading part of a P1 device message and works out its type from the connection type.
 * GetInstance chooses a header class for tcp or udp, sms, console or system input, and each header
 * then reports its size, renders itself as text or bytes, and returns a message type. The binary
 * header used over tcp and udp holds a transaction ID followed by an encoding byte and a type
 * byte, and the pair of bytes selects the message type; the text headers instead judge the type
 * from comma-separated fields. MakeHeader builds binary headers for outgoing requests,
 * acknowledgements and text messages.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{				
	public abstract class TP1_Header
	{
        protected EHeadeType FHeadeType;

        public EHeadeType HeadeType { get { return FHeadeType; } }

        /// <summary>
        /// Returns null for any connection type other than the five handled here, so callers have
        /// to check the result before using it.
        /// </summary>
        static public TP1_Header GetInstance(byte[] data, EMsgConnectionType ConnectionType)
        {
            switch (ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    return new TP1_Header_GPRS(data);
                case EMsgConnectionType.sms:
                    return new TP1_Header_SMS(data);
                case EMsgConnectionType.console:
                    return new TP1_Header_Console(data);
                case EMsgConnectionType.system:
                    return new TP1_Header_System(data);

                default:
                    return null;
            }

        }

        public abstract int GetHeadSize();
        public abstract string DataToString();
        public abstract byte[] DataToBytes();
        public abstract TMsgType GetMsgType();
	}

    public class TP1_Header_GPRS : TP1_Header
    {
        public UInt16 FTransactionID;

        public byte FMesEncoding;

        public byte FMessageType;

        /// <summary>
        /// Reads the transaction ID, then the encoding byte, then the type byte, through helpers
        /// that take the array by ref; this order matches the 2+1+1 layout that GetHeadSize
        /// reports.
        /// </summary>
        public TP1_Header_GPRS(byte[] msg)
        {
            FHeadeType = EHeadeType.P1_GPRS;
            FTransactionID = TByteArray.UInt16ConvertSequela(ref msg);
            FMesEncoding = TByteArray.ByteConvert(ref msg);
            FMessageType = TByteArray.ByteConvert(ref msg);

        }

        public override int GetHeadSize()
        {
            return 4; // TransactionID(2), ProtocolID(1), MessageID(1)
        }

        public override TMsgType GetMsgType()
        {
            // The encoding and type bytes are matched as a pair: type 2 is a position report under
            // encoding 0 but a text message under encoding 2. Any pair not listed, such as (0,0),
            // yields none.
            if (FMesEncoding == 1 && FMessageType == 0) return new TP1_MsgType(EMsgType.P1_RequestMsg);
            else if (FMesEncoding == 1 && FMessageType == 1) return new TP1_MsgType(EMsgType.P1_ResponseMsg);
            else if (FMesEncoding == 0 && FMessageType == 2) return new TP1_MsgType(EMsgType.P1_PositionMsg);
            else if (FMesEncoding == 0 && FMessageType == 3) return new TP1_MsgType(EMsgType.P1_Acknowledgement);
            else if (FMesEncoding == 2 && FMessageType == 2) return new TP1_MsgType(EMsgType.P1_TextMsg);
            else if (FMesEncoding == 1 && FMessageType == 4) return new TP1_MsgType(EMsgType.P1_ErrorResponse);
            else return new TP1_MsgType(EMsgType.none);

        }

        public override string DataToString()
        {
            string Result = "";
            Result += FTransactionID.ToString() + ",";
            Result += FMesEncoding.ToString() + ",";
            Result += FMessageType.ToString();

            return Result;
        }

        public override byte[] DataToBytes()
        {
            // BitConverter writes the ID in the machine's byte order, so which byte of the ID
            // lands in DataArray[0] depends on platform endianness.
            byte[] transactionId = BitConverter.GetBytes(this.FTransactionID);
            byte[] DataArray = new byte[4];
            DataArray[0] = transactionId[0];
            DataArray[1] = transactionId[1];
            DataArray[2] = this.FMesEncoding;
            DataArray[3] = this.FMessageType;
            return DataArray;
        }

        /// <summary>
        /// Only the first two bytes of the 64-bit ID are kept; on a little-endian machine 65538
        /// becomes 2. Message types other than request, acknowledgement and text leave all four
        /// bytes zero. The bytes are then read back through the normal constructor.
        /// </summary>
        static public TP1_Header MakeHeader(UInt64 TransID, EMsgType type)
        {
            byte[] tmp = BitConverter.GetBytes(TransID);
            byte[] DataArray = new byte[4];
            switch (type)
            {
                case EMsgType.P1_RequestMsg:
                    DataArray[0] = tmp[0];
                    DataArray[1] = tmp[1];
                    DataArray[2] = 1;
                    DataArray[3] = 0;
                    break;
                case EMsgType.P1_Acknowledgement:
                    DataArray[0] = tmp[0];
                    DataArray[1] = tmp[1];
                    DataArray[2] = 0;
                    DataArray[3] = 3;
                    break;
                case EMsgType.P1_TextMsg:
                    DataArray[0] = tmp[0];
                    DataArray[1] = tmp[1];
                    DataArray[2] = 2;
                    DataArray[3] = 2;
                    break;
            }
            return new TP1_Header_GPRS(DataArray);
        }
    }

    public class TP1_Header_SMS : TP1_Header
    {
        private string FMsg;

        public TP1_Header_SMS(byte[] msg)
        {
            this.FHeadeType = EHeadeType.P1_SMS;
            // SMS text is stored as UTF-16 little-endian and has no binary prefix, which is why
            // GetHeadSize reports zero.
            this.FMsg = System.Text.Encoding.Unicode.GetString(msg);
        }

        public override int GetHeadSize()
        {
            return 0;
        }

        public override TMsgType GetMsgType()
        {
            List<string> ParsedTmp = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(FMsg, ",");
            if (ParsedTmp.Count > 0)
            {
                // A first field of exactly ten characters, as in "1234567890,...", is taken as a
                // position report; any other length, or no field at all, gives a response.
                if (ParsedTmp[0].Length == 10)
                    return new TP1_MsgType(EMsgType.P1_PositionMsg);
                else
                    return new TP1_MsgType(EMsgType.P1_ResponseMsg);
            }
            else return new TP1_MsgType(EMsgType.P1_ResponseMsg);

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
        /// Returns the text between a leading '$' and the first '=': for "$OK:SET_AGPS=1" that is
        /// "OK:SET_AGPS". It returns an empty string when there is no leading '$' or when '=' is at
        /// index 1 or earlier, and an empty input throws on data[0].
        /// </summary>
        static public string GetCommandkey(string data)
        {
            //$OK:SET_AGPS=...
            string dataValue = GetCommandValue(data);
            string ResultValue = "";
            if (data[0] == '$')
            {
                int dataValueIdx = data.IndexOf("=");

                if (dataValueIdx > 1)
                {
                    ResultValue = data.Substring(1, dataValueIdx - 1);
                    return ResultValue;
                }
            }

            return "";
        }

        /// <summary>
        /// Returns the text between the first '=' and the byte-13 string, but only when that string
        /// comes after '=' and the byte-10 string follows it directly. For "A=12" followed by those
        /// two bytes, '=' is at index 1 and byte 13 is at index 4, so Substring(2, 2) gives "12".
        /// When there is no '=', the index is -1 and all the text before the terminator is
        /// returned.
        /// </summary>
        static public string GetCommandValue(string data)
        {
            string Result = "";
            int dataValueIdx = data.IndexOf("=");
            int dataValueLastIdx;
            byte[] TmpArray1 = new byte[] { 13 };
            byte[] TmpArray2 = new byte[] { 10 };

            int iPos1 = data.IndexOf(Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.ConvertToString(TmpArray1));
            int iPos2 = data.IndexOf(Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.ConvertToString(TmpArray2));

            if (iPos1 > dataValueIdx && iPos1 + 1 == iPos2)
            {
                dataValueLastIdx = iPos1;
                // The pre-increment moves the start past '=' before the length is computed from
                // the same variable.
                Result = data.Substring(++dataValueIdx, dataValueLastIdx - dataValueIdx);
                return Result;
            }
            else return "";

        }
    }

    public class TP1_Header_System : TP1_Header
    {
        private EErrorType FErrorType;

        public EErrorType ErrorType { get { return FErrorType; } }

        public TP1_Header_System(byte[] data)
        {
            this.FHeadeType = EHeadeType.P1_System;
            // Only codes 1, 2 and 3 are mapped; any other first byte leaves FErrorType at its
            // default value, and an empty array throws.
            switch (data[0])
            { 
                case 1:
                    this.FErrorType = EErrorType.Connection;
                    break;
                case 2:
                    this.FErrorType = EErrorType.Communication;
                    break;
                case 3:
                    this.FErrorType = EErrorType.Message;
                    break;
            }
        }

        public override int GetHeadSize()
        {
            return 0;
        }

        public override TMsgType GetMsgType()
        {
            // Every system header is reported as an error response, whatever its error type.
            return new TP1_MsgType(EMsgType.P1_ErrorResponse);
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

    public class TP1_Header_Console : TP1_Header
    {
        private string FMsg;

        public TP1_Header_Console(byte[] msg)
        {
            this.FHeadeType = EHeadeType.P1_Console;
            this.FMsg = System.Text.Encoding.Unicode.GetString(msg);
        }

        public override int GetHeadSize()
        {
            return 0;
        }

        public override TMsgType GetMsgType()
        {
            List<string> ParsedTmp = Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.divideSring(FMsg, ",");
            // Fourteen or more comma fields mark a position report; shorter console input is
            // treated as a response.
            if (ParsedTmp.Count >= 14)
            {
                return new TP1_MsgType(EMsgType.P1_PositionMsg);
            }
            else return new TP1_MsgType(EMsgType.P1_ResponseMsg);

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
