/*
 * Builds A1 AT requests from command structs and checks their AT text and the bytes each transport
 * gets. For tcp and udp the text follows a two-byte transaction id, an encoding byte, a type byte
 * and a big-endian text length. Sms sends the bare text, console adds CRLF, and the none transport
 * gives null. The last test sends free-text requests over tcp into the A1 parser and checks which
 * request command, if any, comes back.
 */
using System;
using System.Net;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.A1;
using Xunit;

namespace GHost.Tests.Parser.A1
{
    public class A1RequestTests
    {
        /// <summary>
        /// The text the PDSR request in the first test must produce; its 29 characters give the
        /// length 0x001D in the tcp and udp head.
        /// </summary>
        const string Pdsr = "AT$PDSR=1,30,100,45,2,0,5,3,1";

        // tcp/udp: transaction id, encoding 1, type 0 (request), big-endian length, then the text.
        [Theory]
        [InlineData(EMsgConnectionType.tcp, "1234 0100 001D")]
        [InlineData(EMsgConnectionType.udp, "1234 0100 001D")]
        [InlineData(EMsgConnectionType.sms, "")]
        [InlineData(EMsgConnectionType.console, "")]
        public void RequestIsFramedPerTransport(EMsgConnectionType type, string head)
        {
            // Eight fields are set here, yet Pdsr holds nine values; its 0 comes from a field left
            // at its default.
            SA1_Command_PDSR p = new SA1_Command_PDSR { Mode = 1, MinimumTime = 30, Distance = 100, HeadingChange = 45, Destination = 2, Delay = 5, TimeMultiplier = 3, IgnoreGPS = 1 };
            TA1_ATRequestMsg msg = new TA1_ATRequestMsg_PDSR(p, ERequestType.Setting);

            byte[] data = msg.Get_RequestMsg(0x1234, type, Encoding.ASCII);

            // Only as many bytes as head describes are turned to hex; for sms and console head is
            // empty, so nothing is compared and the text starts at offset 0.
            string hex = BitConverter.ToString(data, 0, head.Replace(" ", "").Length / 2).Replace("-", "");
            Assert.Equal(head.Replace(" ", ""), hex);
            // Whatever follows the head must be the AT text itself, with CRLF added only for
            // console.
            Assert.Equal(type == EMsgConnectionType.console ? Pdsr + "\r\n" : Pdsr, Encoding.ASCII.GetString(data, hex.Length / 2, data.Length - hex.Length / 2));
            Assert.Null(msg.Get_RequestMsg(0x1234, EMsgConnectionType.none, Encoding.ASCII));
        }

        [Fact]
        public void RequestsBuildTheirATText()
        {
            SA1_Command_Hosts host = new SA1_Command_Hosts { Index = 1, FQDN = 0, IPAddress = IPAddress.Parse("127.0.0.1"), Port = 7988 };
            SA1_Command_Getpds getpds = new SA1_Command_Getpds { Option = 2, Duration = 10, Year = 26, Month = 12, Day = 15, Hour = 8, Minute = 30 };

            Assert.Equal("AT$MODID?", new TA1_ATRequestMsg_ModemID(ERequestType.Query).ToATCommand());
            Assert.Equal("AT$MODID=3001234567", new TA1_ATRequestMsg_ModemID(new SA1_Command_ModemID { ModemID = 3001234567 }, ERequestType.Setting).ToATCommand());
            Assert.Equal("AT$HOSTS=1,0,127.0.0.1,7988", new TA1_ATRequestMsg_Hosts(host, ERequestType.Setting).ToATCommand());
            Assert.Equal("AT$HB=60,1,90", new TA1_ATRequestMsg_HeartBeat(new SA1_Command_HeartBeat { Period = 60, SendGPS = 1, AcquisitionTimeout = 90 }, ERequestType.Setting).ToATCommand());
            Assert.Equal("AT$PDSR?", new TA1_ATRequestMsg_PDSR(ERequestType.Query).ToATCommand());
            Assert.Equal("AT$GETPDS=2,10,26,12,15,8,30", new TA1_ATRequestMsg_Getpds(getpds).ToATCommand());
            // With only Option set, the text stops after the option and lists none of the zeroed
            // fields.
            Assert.Equal("AT$GETPDS=2", new TA1_ATRequestMsg_Getpds(new SA1_Command_Getpds { Option = 2 }).ToATCommand());
            Assert.Equal("AT$GETCAM=1,0,2,3", new TA1_ATRequestMsg_GetCAM(new SA1_Command_GetCAM { CameraID = 1, ImageSize = 2, PackageNum = 3 }).ToATCommand());

            // ToATCommand writes the payload as hex, but the framed request carries the two raw
            // bytes: the length 11 is the nine characters of AT$SNDGA= plus those two bytes, not
            // four hex digits.
            TA1_ATRequestMsg garmin = new TA1_ATRequestMsg_Garmin(new byte[] { 0xA1, 0x0D });
            Assert.Equal("AT$SNDGA=A10D", garmin.ToATCommand());
            Assert.Equal(new byte[] { 0x12, 0x34, 1, 0, 0, 11, (byte)'A', (byte)'T', (byte)'$', (byte)'S', (byte)'N', (byte)'D', (byte)'G', (byte)'A', (byte)'=', 0xA1, 0x0D },
                garmin.Get_RequestMsg(0x1234, EMsgConnectionType.tcp, Encoding.ASCII));
        }

        // A request sent over tcp comes back through the parser as the request command of its key.
        [Theory]
        [InlineData("AT$MODID=3001234567", typeof(TA1_ATRequestCommand_ModemID), "3001234567")]
        [InlineData("AT$HB=30,1,60", typeof(TA1_ATRequestCommand_HB), "30,0,0")]
        [InlineData("AT$PDSR=1,30,100", typeof(TA1_ATRequestCommand_PDSR), "1,30,100,0,0,0,0,0,0")]
        [InlineData("AT$GETPDS=1", typeof(TA1_ATRequestCommand_Getpds), "0,0,0,0,0,0,0")]
        [InlineData("AT$HOSTS=1,0,127.0.0.1,7988", null, null)]
        public void RequestOverTcpParsesAsItsCommand(string text, Type expected, string value)
        {
            byte[] data = new TA1_ATRequestMsg_FreeCommand(text).Get_RequestMsg(7, EMsgConnectionType.tcp, Encoding.ASCII);

            TBaseMsg[] msgs = TMsgParse.GetInstance(EMsgParserType.MsgParser_A1).AnalysisMsg(data, EMsgConnectionType.tcp);

            if (expected == null)
            {
                Assert.Empty(msgs);
                return;
            }
            Assert.IsType(expected, Assert.Single(msgs));
            // DataToString shows what the parser kept: HB=30,1,60 reads back as 30,0,0, and
            // PDSR=1,30,100 is padded with zeros to nine values.
            Assert.Equal(value, msgs[0].DataToString());
        }
    }
}
