/*
 * Two monitoring record layouts, each starting with an embedded GPS fix. Type1 adds an average
 * speed, 20 speed samples, 20 RPM samples, two status bytes and a mileage counter, for 110 bytes
 * in all. Type2 keeps only the average speed, the status bytes and the mileage, for 30 bytes. Each
 * type reads its fields from the front of a byte array, writes them back in the same order and
 * prints them as one comma-separated line.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public struct STTIA_MonitorStructType1
    {
        public STTIA_GPSData GPSData;
        public ushort AvgSpeed;
        public ushort[] IntSpeed;
        public ushort[] RPM;
        public byte DutyStatus;
        public byte BusStatus;
        public uint Mileage;
        public int DataLength
        {
            get { return GetDataLength(); }
        }

        public string DataToString()
        {
            string result = "";
            result += GPSData.DataToString() + ",";
            result += AvgSpeed.ToString() + ",";
            foreach (ushort v in IntSpeed)
                result += v.ToString() + ",";
            foreach (ushort v in RPM)
                result += v.ToString() + ",";
            result += DutyStatus.ToString() + ",";
            result += BusStatus.ToString() + ",";
            result += Mileage.ToString();
            return result;
        }

        public void Import(ref byte[] data)
        {
            // GPSData is a struct field, so calling Import on it updates this record's own copy in
            // place, using up the first 22 bytes before the remaining fields are read.
            GPSData.Import(ref data);
            AvgSpeed = TByteArray.UInt16Convert(ref data);
            // The sample arrays are created only here, with 20 entries each; DataToString and
            // DataToBytes loop over them, so they need Import, or arrays set by the caller, before
            // use.
            IntSpeed = new ushort[20];
            for (int i = 0; i < IntSpeed.Length; i++)
                IntSpeed[i] = TByteArray.UInt16Convert(ref data);
            RPM = new ushort[20];
            for (int i = 0; i < RPM.Length; i++)
                RPM[i] = TByteArray.UInt16Convert(ref data);
            DutyStatus = TByteArray.ByteConvert(ref data);
            BusStatus = TByteArray.ByteConvert(ref data);
            Mileage = TByteArray.UInt32Convert(ref data);
        }

        private int GetDataLength()
        {
            // 2 bytes of average speed, 20 × 2 speed samples, 20 × 2 RPM samples, two status bytes
            // and a 4-byte mileage give 2 + 40 + 40 + 2 + 4 = 88, plus 22 for the GPS fix. This
            // assumes the 20-entry arrays that Import creates.
            return (88 + GPSData.DataLength);
        }

        public byte[] DataToBytes()
        {
            MemoryStream Result = new MemoryStream();
            BinaryWriter Bw = new BinaryWriter(Result);
            Bw.Write(GPSData.DataToBytes());
            Bw.Write(AvgSpeed);
            foreach (ushort v in IntSpeed)
                Bw.Write(v);
            foreach (ushort v in RPM)
                Bw.Write(v);
            Bw.Write(DutyStatus);
            Bw.Write(BusStatus);
            Bw.Write(Mileage);
            return Result.ToArray();
        }
    }

    public struct STTIA_MonitorStructType2
    {
        public STTIA_GPSData GPSData;
        public ushort AvgSpeed;
        public byte DutyStatus;
        public byte BusStatus;
        public uint Mileage;
        public int DataLength
        {
            get { return GetDataLength(); }
        }

        public string DataToString()
        {
            string result = "";
            result += GPSData.DataToString() + ",";
            result += AvgSpeed.ToString() + ",";
            result += DutyStatus.ToString() + ",";
            result += BusStatus.ToString() + ",";
            result += Mileage.ToString();
            return result;
        }

        public void Import(ref byte[] data)
        {
            GPSData.Import(ref data);
            AvgSpeed = TByteArray.UInt16Convert(ref data);
            DutyStatus = TByteArray.ByteConvert(ref data);
            BusStatus = TByteArray.ByteConvert(ref data);
            Mileage = TByteArray.UInt32Convert(ref data);
        }

        public byte[] DataToBytes()
        {
            MemoryStream Result = new MemoryStream();
            BinaryWriter Bw = new BinaryWriter(Result);
            Bw.Write(GPSData.DataToBytes());
            Bw.Write(AvgSpeed);
            Bw.Write(DutyStatus);
            Bw.Write(BusStatus);
            Bw.Write(Mileage);
            return Result.ToArray();
        }

        private int GetDataLength()
        {
            // 2 bytes of average speed, two status bytes and a 4-byte mileage make 8, so with the
            // 22-byte GPS fix the record is 30 bytes.
            return (8 + GPSData.DataLength);
        }
    }
}
