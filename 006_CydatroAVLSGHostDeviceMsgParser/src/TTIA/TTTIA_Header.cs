/*
 * Models the fixed 20-byte header at the start of every frame this parser decodes. One constructor
 * decodes the header from the front of a raw frame, and DataToBytes writes the same fields back in
 * the same order. GetMsgType turns the message ID byte into the type object the parser switches
 * on. Clone gives an independent copy, because every field is a value type or an immutable string.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public class TTTIA_Header : ICloneable
    {
        public string FProtocolID = "APTS";
        public byte FProtocolVer;
        public byte FMessageID;
        public ushort FCustomerID;
        public ushort FCarID;
        public byte FIDStorage;
        public uint FDriverID;
        public ushort FSequence;
        public byte FReserved;
        public ushort FLen;


        public TTTIA_Header()
        {
        }

        /// <summary>
        /// msg is a by-value parameter, so any reassignment made through the ref calls below stays
        /// inside this constructor, and the caller's variable still refers to the whole frame.
        /// </summary>
        public TTTIA_Header(byte[] msg)
        {
            FProtocolID = "APTS";
            // Fields are read in wire order from offset 0 of msg: a 4-byte ID, then
            // 1+1+2+2+1+4+2+1+2 bytes, 20 bytes in all.
            FProtocolID = System.Text.Encoding.ASCII.GetString(
                TByteArray.ASCIIFilter(TByteArray.CutBytes(ref msg, 0, 4),
                TByteArray.EFilterMode.fmNull));
            FProtocolVer = TByteArray.ByteConvert(ref msg);
            FMessageID = TByteArray.ByteConvert(ref msg);
            FCustomerID = TByteArray.UInt16Convert(ref msg);
            FCarID = TByteArray.UInt16Convert(ref msg);
            FIDStorage = TByteArray.ByteConvert(ref msg);
            FDriverID = TByteArray.UInt32Convert(ref msg);
            FSequence = TByteArray.UInt16Convert(ref msg);
            FReserved = TByteArray.ByteConvert(ref msg);
            FLen = TByteArray.UInt16Convert(ref msg);
        }

        public int DataLength
        {
            get { return GetDataLength(); }
        }

        #region ICloneable 成员

        public object Clone()
        {
            TTTIA_Header Result = new TTTIA_Header();
            Result.FProtocolID = FProtocolID;
            Result.FProtocolVer = FProtocolVer;
            Result.FMessageID = FMessageID;
            Result.FCustomerID = FCustomerID;
            Result.FCarID = FCarID;
            Result.FIDStorage = FIDStorage;
            Result.FDriverID = FDriverID;
            Result.FSequence = FSequence;
            Result.FReserved = FReserved;
            Result.FLen = FLen;
            return Result;
        }

        #endregion

        public TMsgType GetMsgType()
        {
            // The byte is cast directly to EMsgType with no range check, so an ID with no named
            // value still gives a type object; the parser's switch sends such IDs to its default
            // case.
            return new TTTIA_MsgType((EMsgType)FMessageID);
        }

        public string DataToString()
        {
            string result = "";
            result += FProtocolID + ",";
            result += FProtocolVer.ToString() + ",";
            result += FMessageID.ToString() + ",";
            result += FCustomerID.ToString() + ",";
            result += FCarID.ToString() + ",";
            result += FIDStorage.ToString() + ",";
            result += FDriverID.ToString() + ",";
            result += FSequence.ToString() + ",";
            result += FReserved.ToString() + ",";
            result += FLen.ToString();
            return result;
        }

        public byte[] DataToBytes()
        {
            MemoryStream Result = new MemoryStream();
            BinaryWriter Bw = new BinaryWriter(Result);
            StringBuilder sb = new StringBuilder(FProtocolID);
            // Setting Length to 4 pads a shorter ID with '\0' or cuts a longer one, keeping the ID
            // at exactly 4 ASCII bytes so the header stays 20 bytes long.
            sb.Length = 4;
            Bw.Write(Encoding.ASCII.GetBytes(sb.ToString()));
            Bw.Write(FProtocolVer);
            Bw.Write(FMessageID);
            Bw.Write(FCustomerID);
            Bw.Write(FCarID);
            Bw.Write(FIDStorage);
            Bw.Write(FDriverID);
            Bw.Write(FSequence);
            Bw.Write(FReserved);
            Bw.Write(FLen);
            return Result.ToArray();
        }

        private int GetDataLength()
        {
            return (20);
        }
    }
}
