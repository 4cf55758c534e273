/*
 * Builds P1 device input byte by byte and checks what the P1 parser from TMsgParse makes of it.
 * Binary frames hold the transaction id 0x1234, an encoding byte, a type byte and a body. Framed
 * text puts a big-endian length before ASCII text, while sms and console carry UTF-16 text with no
 * header. The helpers assemble these inputs and the tests check the typed message, its fields and,
 * for positions and heartbeats, the bytes built for the device. They also cover decimal points
 * under a comma culture and input the parser cannot type.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Threading;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.P1;
using Xunit;

namespace GHost.Tests.Parser.P1
{
    public class P1ParseTests
    {
        static TBaseMsg[] Parse(byte[] data, EMsgConnectionType type)
        {
            return TMsgParse.GetInstance(EMsgParserType.MsgParser_P1).AnalysisMsg(data, type);
        }

        /// <summary>
        /// Fails the test unless the input gives exactly one message.
        /// </summary>
        static TBaseMsg ParseOne(byte[] data, EMsgConnectionType type)
        {
            TBaseMsg[] msgs = Parse(data, type);
            Assert.Single(msgs);
            return msgs[0];
        }

        /// <summary>
        /// Appends the low n bytes of v, most significant first: v = 605 with n = 2 adds 0x02,
        /// 0x5D. Any higher bytes of v are dropped.
        /// </summary>
        static void BE(List<byte> b, ulong v, int n)
        {
            for (int i = n - 1; i >= 0; i--) b.Add((byte)(v >> (8 * i)));
        }

        // A binary frame: transaction ID 0x1234, encoding and type, then the body.
        static byte[] Frame(byte encoding, byte type, List<byte> body)
        {
            // The transaction id is fixed, which is why the ack expected below starts with 0x12,
            // 0x34.
            List<byte> b = new List<byte> { 0x12, 0x34, encoding, type };
            b.AddRange(body);
            return b.ToArray();
        }

        // A binary position body in the order paser reads it, with the extension bytes after it.
        static byte[] BinaryPosition(ushort msgid, params byte[] ext)
        {
            List<byte> b = new List<byte>();
            BE(b, 3001234567UL, 8);
            BE(b, msgid, 2);
            // 46 counts the bytes from the GPS time through the sending time:
            // 6+4+4+3+2+2+4+1+1+2+1+2+2+6+6, so the extension bytes lie outside it.
            b.Add(46); b.Add(0);                     // length, low byte first
            // Times run hour, minute, second, two-digit year, month, day: 10, 30, 45, 26, 12, 15
            // is 2026-12-15 10:30:45.
            b.AddRange(new byte[] { 10, 30, 45, 26, 12, 15 });
            // The scaled integers match the asserted values: 2506250 / 100000 = 25.0625, 605 / 10
            // = 60.5, 2700 / 10 = 270, 12 / 10 = 1.2 and 1250 / 1000 = 1.25.
            BE(b, 2506250, 4);                       // latitude 25.0625
            BE(b, 12151250, 4);                      // longitude 121.5125
            BE(b, 35, 3);                            // altitude
            BE(b, 605, 2);                           // speed 60.5
            BE(b, 2700, 2);                          // direction 270.0
            BE(b, 123456, 4);                        // odometer
            b.Add(12);                               // HDOP 1.2
            b.Add(9);                                // satellites
            b.Add(1); b.Add(3);                      // IO: output 1, input 3
            b.Add(5);                                // vehicle status
            BE(b, 1250, 2);                          // analog 1.25
            BE(b, 2500, 2);                          // analog 2.5
            // RTC time, then sending time, in the same six-byte order.
            b.AddRange(new byte[] { 10, 30, 46, 26, 12, 15 });
            b.AddRange(new byte[] { 10, 30, 50, 26, 12, 15 });
            b.AddRange(ext);
            // Encoding 0 with type 2 marks a binary position frame.
            return Frame(0, 2, b);
        }

        // The text position line: 14 fields, then the odometer and the geofence index.
        static string Line(int msgid)
        {
            // Longitude comes before latitude here, the reverse of the binary body.
            return "3001234567,20261215103045,121.5125,25.0625,60.5,270,35,9," + msgid +
                ",1,3,1.25,2.5,20261215103046,1.5,7";
        }

        static byte[] Text(string text, EMsgConnectionType type)
        {
            // The CRLF is added before the length is taken, so the length prefix counts it.
            text += "\r\n";
            if (type == EMsgConnectionType.tcp || type == EMsgConnectionType.udp)
            {
                List<byte> b = new List<byte>();
                // Encoding 1 with type 1 frames a text reply; the length is the character count,
                // which equals the ASCII byte count.
                BE(b, (ulong)text.Length, 2);
                b.AddRange(Encoding.ASCII.GetBytes(text));
                return Frame(1, 1, b);
            }
            // Outside tcp and udp the text goes as UTF-16 with no header and no transaction id.
            return Encoding.Unicode.GetBytes(text);
        }

        static byte[] Position(int msgid, EMsgConnectionType type, params byte[] ext)
        {
            // Over sms and console ext is ignored; the text line already ends with geofence index
            // 7.
            if (type == EMsgConnectionType.tcp || type == EMsgConnectionType.udp)
                return BinaryPosition((ushort)msgid, ext);
            // Unlike Text, no CRLF is added to the position line.
            return Encoding.Unicode.GetBytes(Line(msgid));
        }

        [Fact]
        public void PositionOverTcpGivesEveryField()
        {
            TBaseMsg msg = ParseOne(BinaryPosition(2), EMsgConnectionType.tcp);

            TP1_PositionMsg_MsgPos pos = Assert.IsType<TP1_PositionMsg_MsgPos>(msg);
            Assert.Equal(EPositionMsg_MsgType.GPSMsg, pos.PosMsgType);
            Assert.Equal(46, pos.DataLength);
            SP1_PositionMsg p = pos.DataToStruct();
            Assert.Equal(3001234567UL, p.ModemID);
            Assert.Equal(2, p.MessageID);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 45), p.GPSTime);
            Assert.Equal(25.0625, p.Latitude, 4);
            Assert.Equal(121.5125, p.Longitude, 4);
            Assert.Equal(35, p.Altitude);
            Assert.Equal(60.5, p.Speed, 4);
            Assert.Equal(270.0, p.Direction, 4);
            Assert.Equal(123456, p.Odometer);
            Assert.Equal(1.2, p.HDOP, 4);
            Assert.Equal(9, p.Satellites);
            Assert.Equal(3, p.IOInput);
            Assert.Equal(1, p.IOOutput);
            Assert.Equal(5, p.VehicleStatus);
            Assert.Equal(1.25, p.AnalogInput1, 4);
            Assert.Equal(2.5, p.AnalogInput2, 4);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 46), p.RTCTime);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 50), p.SendingTime);
            // Without extension bytes ExtendPosData stays null.
            Assert.Null(p.ExtendPosData);

            // The receipt echoes the transaction ID with an acknowledgement header and no body.
            Assert.Equal(new byte[] { 0x12, 0x34, 0, 3, 0, 0 }, pos.Get_BinaryMsgAck().MsgInfo.msg);
        }

        [Theory]
        [InlineData(EMsgConnectionType.udp)]
        [InlineData(EMsgConnectionType.sms)]
        [InlineData(EMsgConnectionType.console)]
        public void PositionOverEachTransport(EMsgConnectionType type)
        {
            // The same values must come out of the binary body over udp and the UTF-16 line over
            // sms and console.
            SP1_PositionMsg p = Assert.IsType<TP1_PositionMsg_MsgPos>(ParseOne(Position(2, type), type)).DataToStruct();

            Assert.Equal(3001234567UL, p.ModemID);
            Assert.Equal(2, p.MessageID);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 45), p.GPSTime);
            Assert.Equal(25.0625, p.Latitude, 4);
            Assert.Equal(121.5125, p.Longitude, 4);
            Assert.Equal(60.5, p.Speed, 4);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 46), p.RTCTime);
            Assert.Equal(1.25, p.AnalogInput1, 4);
        }

        [Theory]
        [InlineData(EP1_PosMsg.SOS, EMsgConnectionType.tcp, typeof(TP1_PositionMsg_MsgPos))]
        [InlineData(EP1_PosMsg.INOUTGEOFENCE, EMsgConnectionType.tcp, typeof(TP1_PositionMsg_Geofence))]
        [InlineData(EP1_PosMsg.GEOFENCEINDEX, EMsgConnectionType.udp, typeof(TP1_PositionMsg_Geofence))]
        [InlineData(EP1_PosMsg.INOUTGEOFENCE, EMsgConnectionType.sms, typeof(TP1_PositionMsg_Geofence))]
        [InlineData(EP1_PosMsg.GEOFENCEINDEX, EMsgConnectionType.console, typeof(TP1_PositionMsg_Geofence))]
        public void PositionKindIsChosenByMessageID(EP1_PosMsg kind, EMsgConnectionType type, Type expected)
        {
            // The 7 becomes the extension byte of a binary body; over sms and console the line
            // carries 7 as its last field instead.
            TBaseMsg msg = ParseOne(Position((int)kind, type, 7), type);

            Assert.IsType(expected, msg);
            // Both expected types are cast to TP1_PositionMsg_GPS and read through its
            // DataToStruct.
            SP1_PositionMsg p = ((TP1_PositionMsg_GPS)msg).DataToStruct();
            Assert.Equal((int)kind, p.MessageID);
            Assert.Equal(3001234567UL, p.ModemID);
            // Only geofence messages are checked for extended data holding the index.
            if (expected == typeof(TP1_PositionMsg_Geofence))
            {
                TP1_ExtendPosData_GeoFence ext = Assert.IsType<TP1_ExtendPosData_GeoFence>(p.ExtendPosData);
                Assert.Equal(ExtendPosDataType.GeoFence, ext.type);
                Assert.Equal(7, ext.DataToStruct().GeoFenceIndex);
            }
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp)]
        [InlineData(EMsgConnectionType.udp)]
        public void HeartbeatGivesRTCTime(EMsgConnectionType type)
        {
            List<byte> b = new List<byte>();
            BE(b, 3001234567UL, 8);
            // Message id 171 with length 6 covers just the six RTC bytes.
            BE(b, 171, 2);
            b.Add(6); b.Add(0);
            b.AddRange(new byte[] { 10, 30, 45, 26, 12, 15 });
            byte[] data = Frame(0, 2, b);

            // The frame is the one the code builds for a heartbeat.
            SP1_PosCommand_Heartbeat rtc = new SP1_PosCommand_Heartbeat { RTCHour = 10, RTCMinute = 30, RTCSeconds = 45, RTCYear = 26, RTCMonth = 12, RTCDay = 15 };
            // Get_Heartbeat with transaction id 0x1234 and the modem id must give these exact
            // bytes, so builder and parser share one layout.
            Assert.Equal(data, new TP1_PositionMsg_MsgHeartBeat(rtc).Get_Heartbeat(0x1234, 3001234567UL));

            TP1_PositionMsg_MsgHeartBeat hb = Assert.IsType<TP1_PositionMsg_MsgHeartBeat>(ParseOne(data, type));
            Assert.Equal(EPositionMsg_MsgType.HeartBeatMsg, hb.PosMsgType);
            // The string lists modem id, message id, length, then the six RTC values in wire
            // order.
            Assert.Equal("3001234567,171,6,10,30,45,26,12,15", hb.DataToString());
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp)]
        [InlineData(EMsgConnectionType.udp)]
        [InlineData(EMsgConnectionType.sms)]
        [InlineData(EMsgConnectionType.console)]
        public void ResponseGivesItsClass(EMsgConnectionType type)
        {
            // Text frames each reply for the given transport, so every reply is checked over all
            // four.
            SP1_Command_APN apn = Assert.IsType<TP1_ATResponseMsg_APN>(ParseOne(Text("$APN=internet,user,secret", type), type)).DataToStruct();
            Assert.Equal("internet", apn.APN);
            Assert.Equal("user", apn.UserName);
            Assert.Equal("secret", apn.password);

            SP1_Command_GPSS gpss = Assert.IsType<TP1_ATResponseMsg_GPSS>(ParseOne(Text("$GPSS=5,2,30,1", type), type)).DataToStruct();
            Assert.Equal(5, gpss.TimeOut);
            Assert.Equal(2, gpss.UpdateMode);
            Assert.Equal(30, gpss.UpdateInterval);
            Assert.Equal(SP1_Command_GPSS.EGPSEnable.Enable, gpss.GPSEnable);

            Assert.Equal(3001234567UL, Assert.IsType<TP1_ATResponseMsg_ModemID>(ParseOne(Text("$MODID=3001234567,tracker", type), type)).DataToStruct().ModemID);
            Assert.Equal(5000UL, Assert.IsType<TP1_ATResponseMsg_Port>(ParseOne(Text("$PORT=5000", type), type)).DataToStruct().Port);
            // The hosts reply gives an array of entries; the first holds the address.
            Assert.Equal("127.0.0.1", Assert.IsType<TP1_ATResponseMsg_Hosts>(ParseOne(Text("$HOSTS=1,0,127.0.0.1,5000", type), type)).DataToStruct()[0].IPAddress.ToString());
            Assert.Equal(SP1_Command_IPType.EIPType.TCP, Assert.IsType<TP1_ATResponseMsg_IPType>(ParseOne(Text("$IPTYPE=1", type), type)).DataToStruct().IPType);
            Assert.Equal("1234", Assert.IsType<TP1_ATResponseMsg_PWD>(ParseOne(Text("$PWD=1234", type), type)).DataToStruct().Password);
            Assert.Equal("0912345678", Assert.IsType<TP1_ATResponseMsg_SMSDST>(ParseOne(Text("$SMSDST=0912345678", type), type)).DataToStruct().Address);
            Assert.Equal(3.6f, Assert.IsType<TP1_ATResponseMsg_Batl>(ParseOne(Text("$BATL=1,10,3.6", type), type)).DataToStruct().Voltage);
        }

        // Under a culture with a decimal comma, the text of a position, a text message and the
        // AGPS, battery and geofence replies keeps its decimal points, where the parsers read them.
        [Fact]
        public void TextKeepsTheDecimalPointUnderACommaCulture()
        {
            EMsgConnectionType tcp = EMsgConnectionType.tcp;
            // The culture is saved here and restored in finally so later tests do not run under
            // de-DE.
            CultureInfo was = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                // Under de-DE a culture-based format would write 25,0625 and split into extra
                // fields, so 19 fields with points shows the text ignores the culture.
                string[] f = ((TP1_PositionMsg_GPS)ParseOne(BinaryPosition(2), tcp)).DataToStruct().DataToString().Split(',');
                Assert.Equal(19, f.Length);
                // Fields 3 to 15 run from latitude through the second analog input.
                Assert.Equal("25.0625,121.5125,35,60.5,270,123456,1.2,9,3,1,5,1.25,2.5", string.Join(",", f, 3, 13));
                string line = "$GPSMSG=1,X3001234567,20261215103045,121.5125,25.0625,60.5,270,35,9,13,0,0,0,0,20261215103046,0912345678\r\n";
                List<byte> b = new List<byte>();
                BE(b, (ulong)line.Length, 2);
                b.AddRange(Encoding.ASCII.GetBytes(line));
                // Encoding 2 with type 2 frames a text message.
                f = ParseOne(Frame(2, 2, b), tcp).DataToString().Split(',');
                Assert.Equal(12, f.Length);
                // Fields 3 to 6 are longitude, latitude, speed and direction.
                Assert.Equal("121.5125,25.0625,60.5,270", string.Join(",", f, 3, 4));
                // Each reply must read back as its own values with the points intact.
                Assert.Equal("1,25.5,121.5,60", ParseOne(Text("$AGPS=1,25.5,121.5,60", tcp), tcp).DataToString());
                Assert.Equal("1,10,3.6", ParseOne(Text("$BATL=1,10,3.6", tcp), tcp).DataToString());
                Assert.Equal("1,0,25.5,121.5,100,200,5,60,Home,1", ParseOne(Text("$GF=1,0,25.5,121.5,100,200,5,60,Home,1", tcp), tcp).DataToString());
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = was;
            }
        }

        [Fact]
        public void TextErrorAndAcknowledgementOverTcp()
        {
            string line = "$GPSMSG=1,X3001234567,20261215103045,121.5125,25.0625,60.5,270,35,9,13,0,0,0,0,20261215103046,0912345678\r\n";
            List<byte> b = new List<byte>();
            BE(b, (ulong)line.Length, 2);
            b.AddRange(Encoding.ASCII.GetBytes(line));
            // The X before the modem id still gives modem id 3001234567.
            SP1_TextMsg t = Assert.IsType<TP1_TextMsg>(ParseOne(Frame(2, 2, b), EMsgConnectionType.tcp)).DataToStruct();
            Assert.Equal(3001234567UL, t.ModemID);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 45), t.GPSTime);
            Assert.Equal(13, t.LocMessageID);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 46), t.RTCTime);
            Assert.Equal("0912345678", t.PhoneNumber);

            // An error frame, encoding 1 with type 4, carries its text with no length prefix.
            TP1_ErrorResponse_Message err = Assert.IsType<TP1_ErrorResponse_Message>(
                ParseOne(Frame(1, 4, new List<byte>(Encoding.ASCII.GetBytes("BUSY"))), EMsgConnectionType.tcp));
            Assert.Equal("BUSY", err.DataToString());

            // The status is a signed big-endian 32-bit value: 0xFFFFFFFE reads as -2.
            Assert.Equal(-2, Assert.IsType<TP1_Acknowledgement>(
                ParseOne(Frame(0, 3, new List<byte> { 0xFF, 0xFF, 0xFF, 0xFE }), EMsgConnectionType.tcp)).StatusCode);
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp, "OK:APN", ECommandType.P1_APN)]
        [InlineData(EMsgConnectionType.sms, "ERROR:GPSS", ECommandType.P1_GPSS)]
        [InlineData(EMsgConnectionType.console, "OK:SGFSET", ECommandType.P1_SGFSet)]
        public void CommandResultGivesItsCommand(EMsgConnectionType type, string text, ECommandType command)
        {
            TP1_ATResponseMsg_CommandResult msg = Assert.IsType<TP1_ATResponseMsg_CommandResult>(ParseOne(Text(text, type), type));

            // Every command result has type CommandResult; the command it answers, named after the
            // colon, is in CommandKey.
            Assert.Equal(ECommandType.CommandResult, msg.CommandType);
            Assert.Equal(command, msg.CommandKey);
        }

        [Fact]
        public void MalformedInputGivesNoTypedMessage()
        {
            // An encoding/type pair the header does not know gives nothing.
            Assert.Empty(Parse(Frame(7, 7, new List<byte> { 0, 0 }), EMsgConnectionType.tcp));
            // A line with no command key stays as raw text.
            TP1_ATResponseMsg_None none = Assert.IsType<TP1_ATResponseMsg_None>(ParseOne(Text("garbage", EMsgConnectionType.console), EMsgConnectionType.console));
            // A line with no known key still gives one message, typed none; it is not dropped.
            Assert.Equal(ECommandType.none, none.CommandType);
        }
    }
}
