/*
 * Holds one GPS fix and converts it between a packed 22-byte layout and separate fields. Import
 * reads the fields from the front of a byte array in declaration order. DataToBytes writes them in
 * that same order, and DataToString joins them with commas in that order too. The three lists must
 * stay aligned field for field, so adding or moving a field means changing each of them and the
 * fixed size in GetDataLength.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public struct STTIA_GPSData
    {
        public byte Satellite;
        public byte GPSStatus;
        public byte Longitude_Du;
        public byte Longitude_Fen;
        public ushort Longitude_Miao;
        public byte Longitude_Quadrant;
        public byte Latitude_Du;
        public byte Latitude_Fen;
        public ushort Latitude_Miao;
        public byte Latitude_Quadrant;
        public ushort Direction;
        public ushort IntSpeed;
        public byte Year;
        public byte Month;
        public byte Day;
        public byte Hour;
        public byte Minute;
        public byte Second;
        public int DataLength
        {
            get { return GetDataLength(); }
        }

        /// <summary>
        /// Produces 18 comma-separated numbers in layout order, with no trailing comma, so a caller
        /// can append it inside a larger comma-separated line.
        /// </summary>
        public string DataToString()
        {
            string result = "";
            result += Satellite.ToString() + ",";
            result += GPSStatus.ToString() + ",";
            result += Longitude_Du.ToString() + ",";
            result += Longitude_Fen.ToString() + ",";
            result += Longitude_Miao.ToString() + ",";
            result += Longitude_Quadrant.ToString() + ",";
            result += Latitude_Du.ToString() + ",";
            result += Latitude_Fen.ToString() + ",";
            result += Latitude_Miao.ToString() + ",";
            result += Latitude_Quadrant.ToString() + ",";
            result += Direction.ToString() + ",";
            result += IntSpeed.ToString() + ",";
            result += Year.ToString() + ",";
            result += Month.ToString() + ",";
            result += Day.ToString() + ",";
            result += Hour.ToString() + ",";
            result += Minute.ToString() + ",";
            result += Second.ToString();
            return result;
        }

        /// <summary>
        /// Every read takes from the front of the ref array, so these calls use 22 bytes in all and
        /// their order is the byte order of the layout; swapping two lines swaps which bytes land
        /// in which field.
        /// </summary>
        public void Import(ref byte[] data)
        {
            Satellite = TByteArray.ByteConvert(ref data);
            GPSStatus = TByteArray.ByteConvert(ref data);
            Longitude_Du = TByteArray.ByteConvert(ref data);
            Longitude_Fen = TByteArray.ByteConvert(ref data);
            Longitude_Miao = TByteArray.UInt16Convert(ref data);
            Longitude_Quadrant = TByteArray.ByteConvert(ref data);
            Latitude_Du = TByteArray.ByteConvert(ref data);
            Latitude_Fen = TByteArray.ByteConvert(ref data);
            Latitude_Miao = TByteArray.UInt16Convert(ref data);
            Latitude_Quadrant = TByteArray.ByteConvert(ref data);
            Direction = TByteArray.UInt16Convert(ref data);
            IntSpeed = TByteArray.UInt16Convert(ref data);
            Year = TByteArray.ByteConvert(ref data);
            Month = TByteArray.ByteConvert(ref data);
            Day = TByteArray.ByteConvert(ref data);
            Hour = TByteArray.ByteConvert(ref data);
            Minute = TByteArray.ByteConvert(ref data);
            Second = TByteArray.ByteConvert(ref data);
        }

        /// <summary>
        /// Byte fields take one byte and ushort fields take two, written little-endian by
        /// BinaryWriter, so the stream ends up exactly as long as GetDataLength reports.
        /// </summary>
        public byte[] DataToBytes()
        {
            MemoryStream Result = new MemoryStream();
            BinaryWriter Bw = new BinaryWriter(Result);
            Bw.Write(Satellite);
            Bw.Write(GPSStatus);
            Bw.Write(Longitude_Du);
            Bw.Write(Longitude_Fen);
            Bw.Write(Longitude_Miao);
            Bw.Write(Longitude_Quadrant);
            Bw.Write(Latitude_Du);
            Bw.Write(Latitude_Fen);
            Bw.Write(Latitude_Miao);
            Bw.Write(Latitude_Quadrant);
            Bw.Write(Direction);
            Bw.Write(IntSpeed);
            Bw.Write(Year);
            Bw.Write(Month);
            Bw.Write(Day);
            Bw.Write(Hour);
            Bw.Write(Minute);
            Bw.Write(Second);
            return Result.ToArray();
        }

        /// <summary>
        /// Sum of the field widths: 14 byte fields at 1 byte each plus 4 ushort fields at 2 bytes
        /// each gives 14 + 8 = 22.
        /// </summary>
        private int GetDataLength()
        {
            return (22);
        }
    }
}
