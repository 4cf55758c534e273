using System;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1;
using Xunit;
using static GHost.Tests.Parser.U1.U1ParseTests;

namespace GHost.Tests.Parser.U1
{
    public class U1MalformedTests
    {
        // tcp input is hex; sms/console input is the text the transport hands on. A null type means nothing is parsed.
        [Theory]
        [InlineData(EMsgConnectionType.tcp, "00070902AABB", null, "")]                                       // unknown encoding and type
        [InlineData(EMsgConnectionType.tcp, "000701000007415424475053", null, "")]                         // request of no known command
        [InlineData(EMsgConnectionType.tcp, "0007000200000000B2E3348700000040", typeof(TU1_PositionMsg_MsgPos), "3001234567,0,64,")] // body cut short
        [InlineData(EMsgConnectionType.sms, "3001234567,20261215,121.5", typeof(TU1_PositionMsg_MsgPos), "0,0,0,")] // too few fields
        [InlineData(EMsgConnectionType.console, "3001234567,20261215,121.5", typeof(TU1_ATResponseMsg_None), "3001234567,20261215,121.5")]
        public void ShortOrMalformedInput(EMsgConnectionType type, string input, Type expected, string start)
        {
            TBaseMsg[] msgs = Parse(type == EMsgConnectionType.tcp ? Hex(input) : Encoding.Unicode.GetBytes(input), type);

            if (expected == null)
                Assert.Empty(msgs);
            else
            {
                Assert.IsType(expected, Assert.Single(msgs));
                Assert.StartsWith(start, msgs[0].DataToString());
            }
        }

        [Theory]
        [InlineData(new byte[] { 0x12 }, "CCD Image Length Error")]            // two bytes announced, one sent
        [InlineData(new byte[] { 0x12, 0x34, 0 }, "CCD Image CheckSum Error")] // checksum 0 instead of 0x26
        public void BrokenCameraPacketThrows(byte[] tail, string error)
        {
            byte[] ccd = Cat(Be(3, 2), new byte[] { 0, 2 }, Be(3001234567, 8), Be(0x100, 2), new byte[] { 1 }, Be(300, 2), Be(4, 2), Be(2, 2), tail);

            Assert.StartsWith(error, Assert.Throws<Exception>(() => Parse(ccd, EMsgConnectionType.tcp)).Message);
        }
    }
}
