using System;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1;
using Xunit;
using static GHost.Tests.Parser.U1.U1ParseTests;

namespace GHost.Tests.Parser.U1
{
    public class U1RequestTests
    {
        static TU1_ATRequestMsg Request(string kind)
        {
            switch (kind)
            {
                case "HB": return new TU1_ATRequestMsg_HeartBeat(new SU1_Command_HeartBeat { Period = 60, SendGPS = 1, AcquisitionTimeout = 90 }, ERequestType.Setting);
                case "HB?": return new TU1_ATRequestMsg_HeartBeat(ERequestType.Query);
                case "MODID": return new TU1_ATRequestMsg_ModemID(new SU1_Command_ModemID { ModemID = 3001234567 }, ERequestType.Setting);
                case "PDSR": return new TU1_ATRequestMsg_PDSR(new SU1_Command_PDSR { Mode = 1, MinimumTime = 30, Distance = 100, HeadingChange = 45, Delay = 5, TimeMultiplier = 3, IgnoreGPS = true }, ERequestType.Setting);
                case "HOSTS?": return new TU1_ATRequestMsg_Hosts(ERequestType.Query);
                case "GETPDS": return new TU1_ATRequestMsg_Getpds(new SU1_Command_Getpds { Option = 2, Duration = 10, Year = 26, Month = 12, Day = 15, Hour = 8, Minute = 30 });
                case "GETCAM": return new TU1_ATRequestMsg_GetCAM(new SU1_Command_GetCAM { CameraID = 1, mode = 2, ImageSize = 3, PackageNum = 4 });
                case "SNDGA": return new TU1_ATRequestMsg_Garmin(new byte[] { 0x10, 0xAB });
                default: return new TU1_ATRequestMsg_FreeCommand(kind);
            }
        }

        [Theory]
        [InlineData("HB", "AT$HB=60,1,90")]
        [InlineData("HB?", "AT$HB?")]
        [InlineData("MODID", "AT$MODID=3001234567")]
        [InlineData("PDSR", "AT$PDSR=1,30,100,45,0,0,5,3,1")]
        [InlineData("HOSTS?", "AT$HOSTS?")]
        [InlineData("GETPDS", "AT$GETPDS=2,10,26,12,15,8,30")]
        [InlineData("GETCAM", "AT$GETCAM=1,2,3,4")]
        [InlineData("SNDGA", "AT$SNDGA=10AB")]
        [InlineData("AT$GPS1", "AT$GPS1")]
        public void RequestIsBuiltPerTransport(string kind, string at)
        {
            TU1_ATRequestMsg msg = Request(kind);
            byte[] body = kind == "SNDGA" ? new byte[] { 0x41, 0x54, 0x24, 0x53, 0x4E, 0x44, 0x47, 0x41, 0x3D, 0x10, 0xAB } : Encoding.ASCII.GetBytes(at);

            Assert.Equal(at, msg.ToATCommand());
            Assert.Equal(Cat(Be(0x1234, 2), new byte[] { 1, 0 }, Be((ulong)body.Length, 2), body), msg.Get_RequestMsg(0x1234, EMsgConnectionType.tcp, Encoding.ASCII));
            Assert.Equal(Encoding.Unicode.GetBytes(at), msg.Get_RequestMsg(1, EMsgConnectionType.sms, Encoding.Unicode));
            Assert.Equal(Encoding.ASCII.GetBytes(at + "\r\n"), msg.Get_RequestMsg(1, EMsgConnectionType.console, Encoding.ASCII));
            Assert.Null(msg.Get_RequestMsg(1, EMsgConnectionType.none, Encoding.ASCII));
        }

        // A request as it reaches the host over tcp is read back by the parser into its command.
        [Fact]
        public void RequestOverTcpIsReadBackAsItsCommand()
        {
            TU1_ATRequestCommand_HB hb = Assert.IsType<TU1_ATRequestCommand_HB>(Assert.Single(Parse(Request("HB").Get_RequestMsg(5, EMsgConnectionType.tcp, Encoding.ASCII), EMsgConnectionType.tcp)));
            Assert.Equal(60, hb.DataToStruct().Period);
            Assert.Equal(3001234567UL, Assert.IsType<TU1_ATRequestCommand_ModemID>(Assert.Single(Parse(Request("MODID").Get_RequestMsg(5, EMsgConnectionType.tcp, Encoding.ASCII), EMsgConnectionType.tcp))).DataToStruct().ModemID);
            Assert.Equal("1,30,100,45,0,0,5,3,1", Assert.Single(Parse(Request("PDSR").Get_RequestMsg(5, EMsgConnectionType.udp, Encoding.ASCII), EMsgConnectionType.udp)).DataToString());
            Assert.IsType<TU1_ATRequestCommand_Getpds>(Assert.Single(Parse(Request("GETPDS").Get_RequestMsg(5, EMsgConnectionType.tcp, Encoding.ASCII), EMsgConnectionType.tcp)));
            Assert.Empty(Parse(Request("AT$GPS1").Get_RequestMsg(5, EMsgConnectionType.tcp, Encoding.ASCII), EMsgConnectionType.tcp));
        }
    }
}
