/*
 * Defines the message objects for this protocol. The base class derives the message type from the
 * attached header. TTTIA_NormalReportBack carries only that header. TTTIA_Register decodes a
 * monitor record, identity strings, version bytes and a counted list of file entries from the
 * body. DataToBytes and DataToString both start with the header and then add the body.
 */
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public abstract class TTTIA_BaseMsg : TBaseMsg
    {
        public abstract void Import(ref byte[] data);

        public abstract void Import(TTTIA_BaseMsg msg);

        public abstract byte[] DataToBytes();

        public EMsgType MsgType
        {
            // Needs MsgInfo to be a TTTIA_MsgInfo that has a header. GetMsgType always returns a
            // TTTIA_MsgType, so the outer cast holds.
            get { return ((TTTIA_MsgType)((TTTIA_MsgInfo)this.MsgInfo).Header.GetMsgType()).TTIAMsgType; }
        }
    }

    public class TTTIA_NormalReportBack : TTTIA_BaseMsg
    {
        public int DataLength
        {
            get { return GetDataLength(); }
        }

        public TTTIA_NormalReportBack()
        {
        }

        public TTTIA_NormalReportBack(TTTIA_MsgInfo msginfo)
        {
            FMsgInfo = msginfo;
        }

        /// <summary>
        /// Nothing beyond the header is held, so both Import overloads leave the object unchanged,
        /// DataLength is 0, and DataToBytes returns only the 20 header bytes.
        /// </summary>
        public override void  Import(TTTIA_BaseMsg msg)
        {
        }

        public override void  Import(ref byte[] data)
        {
        }

        public override string DataToString()
        {
            string Result = "";
            Result += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString();
            return Result;
        }

        public override byte[] DataToBytes()
        {
            return ((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes();
        }

        protected int GetDataLength()
        {
            return 0;
        }
    }

    public class TTTIA_Register : TTTIA_BaseMsg
    {
        public STTIA_MonitorStructType2 MonitorData;
        public string IMSI;
        public string IMEI;
        public byte Manufacturer;
        public byte[] OBUVersion;
        public byte RegType;
        public byte DriverIDType;
        public byte FileNumber;
        public STTIA_File[] FileInfo;

        public int DataLength
        {
            get { return GetDataLength(); }
        }

        public TTTIA_Register()
        {
            FileInfo = new STTIA_File[0];
        }

        /// <summary>
        /// The body is decoded only for tcp and udp. For any other connection type the fields keep
        /// their defaults, and FileInfo stays null because only the parameterless constructor sets
        /// it to an empty array.
        /// </summary>
        public TTTIA_Register(TTTIA_MsgInfo msginfo, byte[] data)
        {
            FMsgInfo = msginfo;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Import(ref data);
                    break;
            }
        }

        public override string DataToString()
        {
            string Result = "";
            Result += ((TTTIA_MsgInfo)MsgInfo).Header.DataToString() + ",";
            Result += MonitorData.DataToString() + ",";
            Result += IMSI.ToString() + ",";
            Result += IMEI.ToString() + ",";
            Result += Manufacturer.ToString() + ",";
            Result += System.Text.Encoding.ASCII.GetString(
                TByteArray.ASCIIFilter(OBUVersion, TByteArray.EFilterMode.fmNull)) + ",";
            Result += RegType.ToString() + ",";
            Result += DriverIDType.ToString() + ",";
            Result += FileNumber.ToString() + ",";
            // The loop runs to FileNumber rather than to FileInfo.Length, so the two must agree,
            // as Import makes them; commas go only between entries.
            for (int i = 0; i < FileNumber; i++)
            {
                Result += FileInfo[i].DataToString();
                if (i < FileNumber - 1)
                    Result += ",";
            }
            return Result;
        }

        /// <summary>
        /// Only another TTTIA_Register is copied; any other type is ignored. OBUVersion is cloned,
        /// but FileInfo ends up as the same array object in both messages, and the header is not
        /// copied.
        /// </summary>
        public override void Import(TTTIA_BaseMsg msg)
        {
            if (msg is TTTIA_Register)
            {
                TTTIA_Register e = (TTTIA_Register)msg;
                MonitorData = e.MonitorData;
                IMSI = e.IMSI;
                IMEI = e.IMEI;
                Manufacturer = e.Manufacturer;
                OBUVersion = (byte[])e.OBUVersion.Clone();
                RegType = e.RegType;
                DriverIDType = e.DriverIDType;
                FileNumber = e.FileNumber;
                FileInfo = e.FileInfo;
            }
        }

        public override void Import(ref byte[] data)
        {
            // Fills the struct field in place, using the first 30 bytes of the body.
            MonitorData.Import(ref data);
            // After the monitor record come fixed widths: a 15-byte IMSI, a 15-byte IMEI, a 1-byte
            // manufacturer, 8 raw version bytes and three single bytes, 42 bytes before the file
            // entries.
            byte[] tmp1 = TByteArray.CutBytes(ref data, 0, 15);
            IMSI = System.Text.Encoding.ASCII.GetString(TByteArray.ASCIIFilter(tmp1,
                TByteArray.EFilterMode.fmNull));
            byte[] tmp2 = TByteArray.CutBytes(ref data, 0, 15);
            IMEI = System.Text.Encoding.ASCII.GetString(TByteArray.ASCIIFilter(tmp2,
                TByteArray.EFilterMode.fmNull));
            Manufacturer = TByteArray.ByteConvert(ref data);
            OBUVersion = TByteArray.CutBytes(ref data, 0, 8);
            RegType = TByteArray.ByteConvert(ref data);
            DriverIDType = TByteArray.ByteConvert(ref data);
            FileNumber = TByteArray.ByteConvert(ref data);
            // FileNumber is a byte, so 0 to 255 entries of 10 bytes each follow; FileInfo[i] names
            // the array element itself, so Import fills the stored entry rather than a copy.
            FileInfo = new STTIA_File[FileNumber];
            for (int i = 0; i < FileNumber; i++)
                FileInfo[i].Import(ref data);
        }

        public override byte[] DataToBytes()
        {
            MemoryStream Result = new MemoryStream();
            BinaryWriter Bw = new BinaryWriter(Result);
            Bw.Write(((TTTIA_MsgInfo)MsgInfo).Header.DataToBytes());
            Bw.Write(MonitorData.DataToBytes());
            // IMSI and IMEI are padded with '\0' or cut to 15 characters, so each takes exactly 15
            // bytes.
            StringBuilder sb = new StringBuilder(IMSI, 15);
            sb.Length = 15;
            Bw.Write(System.Text.Encoding.ASCII.GetBytes(sb.ToString()));
            StringBuilder sb2 = new StringBuilder(IMEI, 15);
            sb2.Length = 15;
            Bw.Write(System.Text.Encoding.ASCII.GetBytes(sb2.ToString()));
            Bw.Write(Manufacturer);
            Bw.Write(OBUVersion);
            Bw.Write(RegType);
            Bw.Write(DriverIDType);
            Bw.Write(FileNumber);
            // Writes every element of FileInfo whatever FileNumber holds, so the count byte above
            // matches the entries only when FileNumber equals FileInfo.Length.
            foreach (STTIA_File v in FileInfo)
                Bw.Write(v.DataToBytes());
            return Result.ToArray();
        }

        /// <summary>
        /// Body size without the header is 42 fixed bytes, plus 30 for the monitor record, plus 10
        /// per file. With two files that is 92, and DataToBytes then returns 20 + 92 = 112 bytes.
        /// </summary>
        protected int GetDataLength()
        {
            int Result = 42 + MonitorData.DataLength;
            foreach (STTIA_File v in FileInfo)
                Result += v.DataLength;
            return Result;
        }
    }
}
