/*
 * Feeds EV6 text through the EV6 parser from TMsgParse and checks what comes back. A line starting
 * with $ over tcp becomes a position message, and its fields and ack bytes are checked. OK over
 * tcp becomes an AT response, while the same texts over sms or console give nothing. The last test
 * builds free and binary requests and checks the command type chosen for a key.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.EV6;
using Xunit;

namespace GHost.Tests.Parser.EV6
{
    public class EV6ParseTests
    {
        // "$", unit id, date, time, latitude, longitude, speed, direction, satellites, data type,
        // three inputs, user define, code value, "#": the fields in the order the parser reads them.
        const string Position = "$,EV6001,20261215,103045,N2503.0000,E12130.0000,60.5,270,9,2,1,0,1,123456,A1B2,#\r\n";

        static TBaseMsg[] Parse(string text, EMsgConnectionType type)
        {
            return TMsgParse.GetInstance(EMsgParserType.MsgParser_EV6).AnalysisMsg(Encoding.ASCII.GetBytes(text), type);
        }

        [Fact]
        public void PositionGivesEveryFieldAndItsAck()
        {
            TEV6_PositionMsg pos = Assert.IsType<TEV6_PositionMsg>(Assert.Single(Parse(Position, EMsgConnectionType.tcp)));

            SEV6_PositionMsg p = pos.DataToStruct();
            Assert.Equal("EV6001", p.UnitID);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 45), p.GPSTime);
            // N2503.0000 is degrees then minutes, so 25 + 3/60 gives 25.05; E12130.0000 likewise
            // gives 121 + 30/60 = 121.5.
            Assert.Equal(25.05f, p.Latitude);
            Assert.Equal(121.5f, p.Longitude);
            Assert.Equal(60.5f, p.Speed);
            Assert.Equal(270f, p.Direction);
            Assert.Equal(9, p.Satellites);
            Assert.Equal(2, p.DataType);
            Assert.Equal(1, p.IOInput1);
            Assert.Equal(0, p.IOInput2);
            Assert.Equal(1, p.IOInput3);
            Assert.Equal(123456u, p.UserDefine);
            Assert.Equal("A1B2", p.CodeValue);
            // DataToString gives back the received line, CRLF included.
            Assert.Equal(Position, pos.DataToString());

            // The ack holds the unit id and the date and time fields joined into one, between $
            // and #.
            Assert.Equal("$,EV6001,20261215103045,#", Encoding.ASCII.GetString(pos.Get_BinaryMsgAck().MsgInfo.msg));
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp, "OK\r\n", typeof(TEV6_ATResponseMsg))]
        [InlineData(EMsgConnectionType.sms, Position, null)]
        [InlineData(EMsgConnectionType.console, "OK\r\n", null)]
        public void MessageKindFollowsFirstByteAndTransport(EMsgConnectionType type, string text, Type expected)
        {
            TBaseMsg[] msgs = Parse(text, type);

            if (expected == null)
                Assert.Empty(msgs);
            else
            {
                Assert.IsType(expected, Assert.Single(msgs));
                Assert.Equal(text, msgs[0].DataToString());
            }
        }

        [Fact]
        public void ShortPositionKeepsDefaults()
        {
            // With only two fields after $, a message is still made, but UnitID stays null and
            // GPSTime stays at its default; neither is partly filled.
            TEV6_PositionMsg pos = Assert.IsType<TEV6_PositionMsg>(Assert.Single(Parse("$,EV6001,20261215,#\r\n", EMsgConnectionType.tcp)));

            Assert.Null(pos.UnitID);
            Assert.Equal(default(DateTime), pos.DataToStruct().GPSTime);
        }

        [Fact]
        public void RequestsBuildTheirBytes()
        {
            TEV6_ATRequestMsg free = new TEV6_ATRequestMsg_FreeCommand("HB=60");
            TEV6_ATRequestMsg_BinaryCommand bin = new TEV6_ATRequestMsg_BinaryCommand(new byte[] { 0x41, 0x00, 0x42 });

            Assert.Equal(ECommandType.FreeCommand, free.CommandType);
            Assert.Equal("HB=60", Encoding.ASCII.GetString(free.Get_RequestMsg()));
            Assert.Equal(ECommandType.BinaryCommand, bin.CommandType);
            Assert.Equal(new byte[] { 0x41, 0x00, 0x42 }, bin.ToBinaryCommand());
            // DataToString of the binary command shows only the two letters; the zero byte between
            // them does not appear.
            Assert.Equal("AB", bin.DataToString());
            // The key lookup matches getcam in lower case, and an unknown key such as RESET gives
            // none.
            Assert.Equal(ECommandType.FreeCommand, TEV6_MsgParse.GetCommandType("getcam"));
            Assert.Equal(ECommandType.none, TEV6_MsgParse.GetCommandType("RESET"));
        }
    }
}
