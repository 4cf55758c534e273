/*
 * Runs the Xseries parser from TMsgParse.GetInstance for MsgParser_Xseries over buffers for each
 * transport and checks which message classes come back and what they hold. Unlike the U1EPA tests,
 * Wire here only encodes, ASCII for tcp and udp and UTF-16 otherwise, so each case chooses its own
 * line ending or none. The cases cover a position with and without a "$RP:" header, titled
 * responses, a timed MMSG, error codes, the binary acknowledgement, several lines in one buffer,
 * buffers that give no message, and the free command's bytes per transport.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.Xseries;
using Xunit;

namespace GHost.Tests.Parser.Xseries
{
    public class XseriesParseTests
    {
        // Unit id, time, longitude, latitude, speed, heading, altitude, satellites, report id,
        // input, output, then extend data: the fields in the order the parser reads them.
        const string Position = "3001234567,20261215103045,121.5125,25.0625,60.5,270,35,9,2,3,1,RFID=42,DRV";

        // The bytes as each transport hands them on: the device's bytes on tcp/udp, UTF-16 on console/sms.
        static byte[] Wire(string text, EMsgConnectionType type)
        {
            return (type == EMsgConnectionType.tcp || type == EMsgConnectionType.udp)
                ? Encoding.ASCII.GetBytes(text) : Encoding.Unicode.GetBytes(text);
        }

        static TBaseMsg[] Parse(byte[] data, EMsgConnectionType type)
        {
            return TMsgParse.GetInstance(EMsgParserType.MsgParser_Xseries).AnalysisMsg(data, type);
        }

        [Fact]
        public void PositionGivesEveryField()
        {
            // Assert.Single both requires exactly one message and returns it for the type check.
            TXseries_PositionMsg pos = Assert.IsType<TXseries_PositionMsg>(Assert.Single(Parse(Wire(Position + "\r\n", EMsgConnectionType.tcp), EMsgConnectionType.tcp)));

            SXseries_PositionMsg p = pos.DataToStruct();
            // The unit ID stays text here, not a number.
            Assert.Equal("3001234567", p.UnitID);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 45), p.GPSTime);
            Assert.Equal(121.5125f, p.Longitude);
            Assert.Equal(25.0625f, p.Latitude);
            Assert.Equal(60.5f, p.Speed);
            Assert.Equal(270f, p.Heading);
            Assert.Equal(35f, p.Altitude);
            Assert.Equal(9, p.Satellites);
            Assert.Equal(2, p.ReportId);
            Assert.Equal(3, p.IOInput);
            Assert.Equal(1, p.IOOutput);
            Assert.Equal("RFID=42,DRV", p.ExtendData);
            // DataToString gives back the line exactly as sent, without its CRLF.
            Assert.Equal(Position, pos.DataToString());
        }

        /// <summary>
        /// The header is a dollar sign, a title, a colon, an optional tag and a comma; the tag
        /// lands in Header.Tag and is empty when missing or blank, and udp works with no line
        /// ending at all.
        /// </summary>
        [Theory]
        [InlineData(EMsgConnectionType.udp, "$RP:GPS," + Position, "GPS")]
        [InlineData(EMsgConnectionType.sms, Position + "\r\n", "")]
        [InlineData(EMsgConnectionType.console, "$RP:," + Position + "\r\n", "")]
        // Spaces around the line are dropped before the fields are counted and read.
        [InlineData(EMsgConnectionType.tcp, "  " + Position + " \0", "")]
        public void PositionAfterItsHeaderOnEachTransport(EMsgConnectionType type, string text, string tag)
        {
            TXseries_PositionMsg pos = Assert.IsType<TXseries_PositionMsg>(Assert.Single(Parse(Wire(text, type), type)));

            Assert.Equal("3001234567", pos.UnitID);
            Assert.Equal("RFID=42,DRV", pos.DataToStruct().ExtendData);
            Assert.Equal(tag, ((TXseries_MsgInfo)pos.MsgInfo).Header.Tag);
        }

        /// <summary>
        /// MsgTitle is the text between the dollar sign and the colon, and Tag the name between the
        /// plus sign and the equals sign; without a plus sign, as in the MSG line, Tag is empty.
        /// </summary>
        [Theory]
        [InlineData(EMsgConnectionType.tcp, "$OK:+HB=60,1", "OK", "HB")]
        [InlineData(EMsgConnectionType.udp, "$QR:+PDSR=1,30,100", "QR", "PDSR")]
        [InlineData(EMsgConnectionType.sms, "$PR:+MODID=3001234567", "PR", "MODID")]
        [InlineData(EMsgConnectionType.console, "$MSG:hello", "MSG", "")]
        public void ResponseKeepsItsText(EMsgConnectionType type, string text, string title, string tag)
        {
            TXseries_ATResponseMsg_Normal msg = Assert.IsType<TXseries_ATResponseMsg_Normal>(Assert.Single(Parse(Wire(text + "\r\n", type), type)));

            Assert.Equal(EResponseType.Normal, msg.ResponseType);
            // The response's text is the whole line with its header, minus CRLF.
            Assert.Equal(text, msg.DataToString());
            Assert.Equal(title, ((TXseries_MsgInfo)msg.MsgInfo).Header.MsgTitle);
            Assert.Equal(tag, ((TXseries_MsgInfo)msg.MsgInfo).Header.Tag);
        }

        [Fact]
        public void MessageQueryGivesItsTimeAndText()
        {
            // After MMSG= come a 14-digit time and, past the comma, the message text.
            TXseries_ATResponseMsg_MMSG msg = Assert.IsType<TXseries_ATResponseMsg_MMSG>(Assert.Single(Parse(Wire("$QR:+MMSG=20261215103045,hello\r\n", EMsgConnectionType.tcp), EMsgConnectionType.tcp)));

            Assert.Equal(EResponseType.MMSG, msg.ResponseType);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 45), msg.MsgDateTime);
            Assert.Equal("hello", msg.MMSGText);
        }

        /// <summary>
        /// Both ER and ERR titles give an error; the code is the number after the equals sign,
        /// trailing space and NUL are ignored, and with no equals sign the code is 0.
        /// </summary>
        [Theory]
        [InlineData(EMsgConnectionType.tcp, "$ER:+HB=5", 5)]
        [InlineData(EMsgConnectionType.udp, "$ERR:+PDSR=12 \0", 12)]
        [InlineData(EMsgConnectionType.sms, "$ER:+HB=7", 7)]
        [InlineData(EMsgConnectionType.console, "$ERR:+HB", 0)]
        public void ErrorResponseGivesItsCode(EMsgConnectionType type, string text, int code)
        {
            TXseries_ErrorResponse_Message msg = Assert.IsType<TXseries_ErrorResponse_Message>(Assert.Single(Parse(Wire(text + "\r\n", type), type)));

            Assert.Equal(code, msg.ErrorCode);
            Assert.Equal(EErrorType.Message, msg.ErrorType);
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp)]
        public void AcknowledgementGivesSyncAndUnitID(EMsgConnectionType type)
        {
            // Same frame layout as the U1EPA synch: FA F8, a little-endian sync ID and a
            // little-endian unit ID, read here as a uint.
            byte[] data = { 0xFA, 0xF8, 0x34, 0x12, 0x78, 0x56, 0x34, 0x12 };

            TXseries_Synch synch = Assert.IsType<TXseries_Synch>(Assert.Single(Parse(data, type)));
            Assert.Equal(0x1234, synch.SyncID);
            Assert.Equal(0x12345678u, synch.UnitID);
            // DataToString renders the eight raw bytes as uppercase hex with no separators.
            Assert.Equal("FAF8341278563412", synch.DataToString());
        }

        [Fact]
        public void SeveralLinesInOnePacketGiveOneMessageEach()
        {
            // The leading CRLF gives an empty first line that produces nothing, and the last line
            // needs no terminator; messages keep buffer order.
            TBaseMsg[] msgs = Parse(Wire("\r\n" + Position + "\r\n$OK:+HB=60\r\n$ER:+HB=3", EMsgConnectionType.tcp), EMsgConnectionType.tcp);

            Assert.Equal(3, msgs.Length);
            Assert.IsType<TXseries_PositionMsg>(msgs[0]);
            Assert.IsType<TXseries_ATResponseMsg_Normal>(msgs[1]);
            Assert.Equal(3, Assert.IsType<TXseries_ErrorResponse_Message>(msgs[2]).ErrorCode);
        }

        [Theory]
        // A position with too few fields, an acknowledgement without a unit id, a lone byte.
        [InlineData(new byte[] { 0x33, 0x30, 0x30, 0x31, 0x32, 0x33, 0x34, 0x35, 0x36, 0x37, 0x2C, 0x32, 0x30 })]
        [InlineData(new byte[] { 0xFA, 0xF8, 0x34, 0x12, 0, 0, 0, 0 })]
        [InlineData(new byte[] { 0x24 })]
        public void MalformedBufferGivesNoMessage(byte[] data)
        {
            // None of these buffers may throw; each must give an empty array.
            Assert.Empty(Parse(data, EMsgConnectionType.tcp));
        }

        [Fact]
        public void FreeCommandIsSentAsGivenPerTransport()
        {
            // Only console adds CRLF to the free command, and the none transport gives null.
            TXseries_ATRequestMsg msg = new TXseries_ATRequestMsg_FreeCommand("AT$HB=60");

            Assert.Equal("AT$HB=60", Encoding.ASCII.GetString(msg.Get_RequestMsg(EMsgConnectionType.tcp, Encoding.ASCII)));
            Assert.Equal("AT$HB=60\r\n", Encoding.ASCII.GetString(msg.Get_RequestMsg(EMsgConnectionType.console, Encoding.ASCII)));
            Assert.Null(msg.Get_RequestMsg(EMsgConnectionType.none, Encoding.ASCII));
        }
    }
}
