/*
 * Reads and writes one fixed 10-byte file entry: a 4-character ASCII name followed by a
 * 6-character ASCII version. Import takes the entry from the front of a byte array, and
 * DataToBytes writes it back with the same order and widths.
 */
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public struct STTIA_File
    {
        public string FileName;
        public string FileVersion;
        public int DataLength
        {
            get { return GetDataLength(); }
        }

        public string DataToString()
        {
            string result = "";
            result += FileName + ",";
            result += FileVersion;
            return result;
        }

        public void Import(ref byte[] data)
        {
            // Both reads use offset 0 on the same ref array, so the order of these calls is the
            // wire order: name first, then version.
            FileName = System.Text.Encoding.ASCII.GetString(
                TByteArray.ASCIIFilter(TByteArray.CutBytes(ref data, 0, 4),
                TByteArray.EFilterMode.fmNull));
            FileVersion = System.Text.Encoding.ASCII.GetString(
                TByteArray.ASCIIFilter(TByteArray.CutBytes(ref data, 0, 6),
                TByteArray.EFilterMode.fmNull));
        }

        public byte[] DataToBytes()
        {
            MemoryStream Result = new MemoryStream();
            BinaryWriter Bw = new BinaryWriter(Result);
            StringBuilder sb = new StringBuilder(FileName, 4);
            // Setting Length to 4 pads a shorter name with '\0' or cuts a longer one, so the
            // output is always 4 bytes; "AB" becomes "AB\0\0".
            sb.Length = 4;
            Bw.Write(Encoding.ASCII.GetBytes(sb.ToString()));
            StringBuilder sb2 = new StringBuilder(FileVersion, 6);
            sb2.Length = 6;
            Bw.Write(Encoding.ASCII.GetBytes(sb2.ToString()));
            return Result.ToArray();
        }

        private int GetDataLength()
        {
            return (10);
        }
    }
}
