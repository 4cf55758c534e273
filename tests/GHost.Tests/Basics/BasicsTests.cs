/*
 * xUnit tests pin down the behavior of the shared helpers. They check an AES round trip with the
 * same key, uppercase MD5 hex, and hex parsing. They also check big-endian readers that consume
 * bytes from the front of a ref array, CRLF splitting that keeps the unterminated tail, INI lookup
 * from a stream with a fallback default, and log-rule masks.
 */
using System.IO;
using System.Text;
using Cydatro.AVLS.GHost.Common;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using Cydatro.AVLS.GHost.Utility.Encryption;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Xunit;

namespace GHost.Tests.Basics
{
    public class EncryptionTests
    {
        [Fact]
        public void AesRoundTripNeedsTheSameKey()
        {
            byte[] plain = Encoding.ASCII.GetBytes("position log 2026-12-15");
            byte[] key = Encoding.ASCII.GetBytes("key-one");
            byte[] other = Encoding.ASCII.GetBytes("key-two");
            byte[] coded = TEncryption.AESEncode(ref plain, ref key);
            Assert.NotEqual(plain, coded);
            Assert.Equal(plain, TEncryption.AESDecode(ref coded, ref key));
            bool same;
            // A wrong key may either throw CryptographicException or give other bytes; both count
            // as a failed decode.
            try { same = Encoding.ASCII.GetString(TEncryption.AESDecode(ref coded, ref other)) == "position log 2026-12-15"; }
            catch (System.Security.Cryptography.CryptographicException) { same = false; }
            Assert.False(same);
        }

        [Fact]
        public void Md5StrIsUppercaseHexTwoDigitsAByte()
        {
            string s = "abc";
            byte[] md5 = TEncryption.GetMD5Code(ref s);
            // The expected text is the standard MD5 digest of abc, in uppercase hex with two
            // digits per byte.
            Assert.Equal("900150983CD24FB0D6963F7D28E17F72", TEncryption.GetMD5Str(ref md5));
        }
    }

    public class ByteArrayTests
    {
        [Fact]
        public void HexTextToBytes()
        {
            Assert.Equal(new byte[] { 0x0A, 0x1B, 0xFF }, TByteArray.ConverHexToBytes("0A1bFF"));
        }

        [Fact]
        public void BigEndianReadersConsumeTheirBytes()
        {
            byte[] v = { 0x01, 0x02, 0x00, 0x00, 0x01, 0x00, 0xAA };
            // Reads are big-endian and remove what they read: 01 02 gives 1*256+2 = 258, then 00
            // 00 01 00 gives 256, leaving only AA.
            Assert.Equal((ushort)258, TByteArray.UInt16ConvertSequela(ref v));
            Assert.Equal(256u, TByteArray.UInt32ConvertSequela(ref v));
            Assert.Equal(new byte[] { 0xAA }, v);
            // With one byte left, a 16-bit read yields 0 and leaves the array as it was.
            Assert.Equal((ushort)0, TByteArray.UInt16ConvertSequela(ref v));
            Assert.Equal(new byte[] { 0xAA }, v);
        }

        [Fact]
        public void CrLfSplitKeepsTheUnterminatedTail()
        {
            byte[] crlf = { 13, 10 };
            byte[] buf = Encoding.ASCII.GetBytes("ONE\r\nTWO\r\n\r\nTHR");
            // The empty line between two CRLFs yields no entry, and the bytes after the last CRLF
            // stay in buf for a later call.
            var lines = TByteArray.divideStringBin(ref buf, crlf);
            Assert.Equal(new[] { "ONE", "TWO" }, lines.ConvertAll(l => Encoding.ASCII.GetString(l)));
            Assert.Equal("THR", Encoding.ASCII.GetString(buf));
            string text = "A\r\nB";
            Assert.Equal(new[] { "A" }, TByteArray.divideStringBin(ref text, crlf));
            Assert.Equal("B", text);
        }
    }

    public class IniStreamTests
    {
        [Fact]
        public void GetIniReadsSectionAndKeyFromAStreamElseTheDefault()
        {
            var ms = new MemoryStream(Encoding.ASCII.GetBytes("[Main]\r\nPort=7\r\n[Report]\r\nreportid_1=Start\r\n"));
            var ini = new TiniFile();
            // Section and key match regardless of case, since the stream holds Report and
            // reportid_1.
            Assert.Equal("Start", ini.GetINI("REPORT", "ReportID_1", "-1", ms));
            Assert.Equal("7", ini.GetINI("Main", "Port", "-1", ms));
            // Port exists only under Main, so a lookup in Report falls back to the default.
            Assert.Equal("-1", ini.GetINI("Report", "Port", "-1", ms));
        }
    }

    public class LogRuleTests
    {
        [Theory]
        [InlineData(ECommServerLogType.CommunicationLog, ECommServerLogLevel.ErrorMsg, 2, 4, true)]
        [InlineData(ECommServerLogType.CommunicationLog, ECommServerLogLevel.ProcessMsg, 2, 6, false)]
        [InlineData(ECommServerLogType.ProcessLog, ECommServerLogLevel.RecordMsg, 6, 7, false)]
        [InlineData(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.RecordMsg, 4, 0, false)]
        public void CheckInRuleNeedsTypeAndLevelBits(ECommServerLogType type, ECommServerLogLevel level, int typeMask, int levelMask, bool passes)
        {
            // The last row expects a RecordMsg to be rejected when levelMask is 0.
            Assert.Equal(passes, new TLogRecordInfo(type, level, 0).CheckInRule(typeMask, levelMask));
        }
    }
}
