using System;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1;
using Xunit;
using static GHost.Tests.Parser.U1.U1ParseTests;

namespace GHost.Tests.Parser.U1
{
    public class U1ExtendTests
    {
        // Each extension kind as bytes (hex) after the GPS body on tcp and as the fields after field 14 on sms/console.
        [Theory]
        [InlineData(0x15, "34313432343334340D0A", ",41424344", "ABCD")]
        [InlineData(0x16, "303132333435363738394142", ",0123456789AB", "0123456789AB")]
        [InlineData(0x23, "34373132333435", ",4712345", "4712345")]
        [InlineData(0xa1, "35E8", ",13800", "13800")]
        [InlineData(0xa2, "04B00320001E", ",1200,800,30", "1200,800,30")]
        [InlineData(0xa5, "05", ",5", "5")]
        [InlineData(0xa8, "2EE01004", ",12000,4100", "12000,4100,")]
        [InlineData(0xb5, "FB0AEC", ",-5,10,-20", "-5,10,-20")]
        [InlineData(0xb8, "012C", ",300", "300")]
        [InlineData(0xc3, "03E800190050", ",1000,25,80", "1000,25,80")]
        [InlineData(0xde, "000000000000000100190000000000000002001E0000000000000003000A0000000000000004000B", ",1,25,2,30,3,10,4,11", "1,25,2,30,3,10,4,11")]
        [InlineData(300, "015A5F1E2B0BB8323C01F4210E10000A50640D0A1E2D012C5208", ",1,90,95,30,43,3000,50,60,500,33,3600,10,80,100,3338,30,45,300,21000", "1,90,95,30,43,3000,50,60,500,33,3600,10,80,100,3338,30,45,300,21000")]
        [InlineData(320, "0201334123", ",2,307,16675", "2,307(P0133),16675(C0123)")]
        [InlineData(301, "505A64780BB8012C0FA0007D0001E24000500000000A", ",80,90,100,120,3000,300,4000,125,123456,80,10", "80,90,100,120,3000,300,4000,125,123456,80,10")]
        [InlineData(340, "0201334123", ",2,307,16675", "2,307,16675")]
        [InlineData(341, "0BB8", ",3000", "3000")]
        [InlineData(308, "003C32010A0000012C4B0BB8285A00C800000E10", ",60,50,1,10,300,75,3000,40,90,200,3600", "60,50,1,10,300,75,3000,40,90,200,3600")]
        [InlineData(361, "0BB8", ",3000", "3000")]
        public void ExtendedDataOfEachKind(int msgid, string hex, string text, string expected)
        {
            TU1_ExtendPosData tcp = ((TU1_PositionMsg_GPS)Assert.Single(Parse(Frame(msgid, Hex(hex)), EMsgConnectionType.tcp))).DataToStruct().ExtendPosData;
            TU1_ExtendPosData con = ((TU1_PositionMsg_GPS)Assert.Single(Parse(Text(msgid, text), EMsgConnectionType.console))).DataToStruct().ExtendPosData;

            Assert.Equal(expected, tcp.DataToString());
            Assert.Equal(expected, con.DataToString());
        }
    }
}
