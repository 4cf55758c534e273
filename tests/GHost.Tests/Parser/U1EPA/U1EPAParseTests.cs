/*
 * Runs the U1EPA message parser, taken from TMsgParse.GetInstance for MsgParser_U1EPA, over
 * buffers shaped the way each transport delivers them, and checks the message classes and fields
 * that come back. Line builds a 20-field position line, Wire ends it with CRLF and encodes it as
 * ASCII for tcp and udp or UTF-16 for console and sms, and ParseOne runs AnalysisMsg and insists
 * on exactly one result. The cases cover a full position, the subclass picked by message ID, a
 * J1939 305 report, command results, AT responses, the binary synch frame, a line whose RTC field
 * is not a time, and several lines in one buffer.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA;
using Xunit;

namespace GHost.Tests.Parser.U1EPA
{
    public class U1EPAParseTests
    {
        // 60 hex characters: the speeds of the last 30 seconds, 0, 3, 6, ... 87.
        static readonly string Speeds = Hex30();

        /// <summary>
        /// Each i from 0 to 29 adds i * 3 as two uppercase hex digits, so the string is 60
        /// characters long and its last pair, for i = 29, is 57, which is 87.
        /// </summary>
        static string Hex30()
        {
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < 30; i++) sb.Append((i * 3).ToString("X2"));
            return sb.ToString();
        }

        // The 20-field position line in the order the parser reads it.
        static string Line(int msgid, string field15 = "58")
        {
            // Counting from zero, msgid lands in field 8, the RTC time in field 13 and field15 in
            // field 15; the three values after it become the extension's mileage, RPM and voltage,
            // and the 60 hex characters close the line.
            return "3001234567,20261215103045,121.5125,25.0625,60.5,270,35,9," + msgid +
                ",3,1,1.25,2.5,20261215103046,123456," + field15 + ",67890,2400,126," + Speeds;
        }

        // The bytes as each transport hands them on: the device's bytes on tcp/udp, UTF-16 on console/sms.
        static byte[] Wire(string text, EMsgConnectionType type)
        {
            // Every line gets its own CRLF, so a buffer built from several lines joined with CRLF
            // still ends with a complete last line.
            text += "\r\n";
            return (type == EMsgConnectionType.tcp || type == EMsgConnectionType.udp)
                ? Encoding.ASCII.GetBytes(text) : Encoding.Unicode.GetBytes(text);
        }

        static TBaseMsg ParseOne(byte[] data, EMsgConnectionType type)
        {
            // AnalysisMsg returns an array with one entry per message found in the buffer;
            // Assert.Single fails the test unless there is exactly one.
            TBaseMsg[] msgs = TMsgParse.GetInstance(EMsgParserType.MsgParser_U1EPA).AnalysisMsg(data, type);
            Assert.Single(msgs);
            return msgs[0];
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp)]
        [InlineData(EMsgConnectionType.console)]
        public void PositionLineGivesEveryField(EMsgConnectionType type)
        {
            // Message ID 2 is not one of the alert IDs, so the line comes back as the plain
            // position class.
            TBaseMsg msg = ParseOne(Wire(Line(2), type), type);

            TU1EPA_PositionMsg_MsgPos pos = Assert.IsType<TU1EPA_PositionMsg_MsgPos>(msg);
            // The header in the message's TU1EPA_MsgInfo must report the position message type,
            // not only the object's class.
            Assert.Equal(EMsgType.U1EPA_PositionMsg, ((TU1EPA_MsgType)((TU1EPA_MsgInfo)msg.MsgInfo).Header.GetMsgType()).MsgType);
            SU1EPA_PositionMsg p = pos.DataToStruct();
            Assert.Equal(3001234567UL, p.ModemID);
            // Both times are read from 14 digits as year, month, day, hour, minute and second.
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 45), p.GPSTime);
            Assert.Equal(121.5125f, p.Longitude);
            Assert.Equal(25.0625f, p.Latitude);
            Assert.Equal(60.5f, p.Speed);
            Assert.Equal(270f, p.Direction);
            Assert.Equal(35, p.Altitude);
            Assert.Equal(9, p.Satellites);
            Assert.Equal(2, p.MessageID);
            Assert.Equal(3, p.IOInput);
            Assert.Equal(1, p.IOOutput);
            Assert.Equal(1.25f, p.AnalogInput1);
            Assert.Equal(2.5f, p.AnalogInput2);
            Assert.Equal(new DateTime(2026, 12, 15, 10, 30, 46), p.RTCTime);
            Assert.Equal(123456, p.Odometer);

            // The fields after the odometer come back as a standard extension object whose type
            // tag is Statndard.
            TU1EPA_ExtendPosData_Statnard ext = Assert.IsType<TU1EPA_ExtendPosData_Statnard>(p.ExtendPosData);
            Assert.Equal(ExtendPosDataType.Statndard, ext.type);
            SU1EPA_ExtPositionMsg_Standard s = ext.DataToStruct();
            Assert.Equal(58f, s.EPA_Speed);
            Assert.Equal(67890, s.EPA_Mileage);
            Assert.Equal(2400, s.EPA_RPM);
            Assert.Equal(126f, s.EPA_Voltage);
            // The speed history is kept as the same hex text, not decoded; its last pair, at
            // offset 58, parses back to 87.
            Assert.Equal(Speeds, s.MITATOExtend);
            Assert.Equal(87, Convert.ToInt32(s.MITATOExtend.Substring(58, 2), 16));
        }

        /// <summary>
        /// The message ID alone picks the subclass: 164 gives Geofence, 161 EngineAlert and 321
        /// OBDRPM, while 165 and an unknown 999 fall back to MsgPos.
        /// </summary>
        [Theory]
        [InlineData(EMsgConnectionType.tcp, 164, typeof(TU1EPA_PositionMsg_Geofence))]
        [InlineData(EMsgConnectionType.udp, 161, typeof(TU1EPA_PositionMsg_EngineAlert))]
        [InlineData(EMsgConnectionType.console, 165, typeof(TU1EPA_PositionMsg_MsgPos))]
        [InlineData(EMsgConnectionType.tcp, 999, typeof(TU1EPA_PositionMsg_MsgPos))]
        [InlineData(EMsgConnectionType.tcp, 321, typeof(TU1EPA_PositionMsg_OBDRPM))]
        public void AlertPositionIsChosenByMessageID(EMsgConnectionType type, int msgid, Type expected)
        {
            TBaseMsg msg = ParseOne(Wire(Line(msgid, "4"), type), type);

            Assert.IsType(expected, msg);
            // Whatever class is chosen, MessageID keeps the number from field 8, and DataToString
            // still starts with the modem ID and its comma.
            Assert.Equal(msgid, ((TU1EPA_PositionMsg)msg).MessageID);
            Assert.StartsWith("3001234567,", msg.DataToString());
        }

        // A J1939 305 report gives its eight fields in order.
        [Fact]
        public void J1939_305GivesItsEightFields()
        {
            // After the 15 common fields a 305 report carries eight values instead of the standard
            // extension and speed history, 23 fields in all.
            string line = "3001234567,20261215103045,121.5125,25.0625,60.5,270,35,9,305,3,1,1.25,2.5,20261215103046,123456,1,2,3,4,500,600,7,8";
            TU1EPA_PositionMsg_J1939_305 msg = Assert.IsType<TU1EPA_PositionMsg_J1939_305>(ParseOne(Wire(line, EMsgConnectionType.tcp), EMsgConnectionType.tcp));
            Assert.Equal("1,2,3,4,500,600,7,8", msg.DataToStruct().ExtendPosData.DataToString());
        }

        /// <summary>
        /// The text before the colon gives the result and the name after it the command: PDSR, HB
        /// and MODID map to U1EPA_PDSR, U1EPA_HeartBeat and U1EPA_ModemID.
        /// </summary>
        [Theory]
        [InlineData(EMsgConnectionType.tcp, "OK:PDSR", TU1EPA_ATResponseMsg_CommandResult.EResult.OK, ECommandType.U1EPA_PDSR)]
        [InlineData(EMsgConnectionType.console, "ERROR:HB", TU1EPA_ATResponseMsg_CommandResult.EResult.Error, ECommandType.U1EPA_HeartBeat)]
        [InlineData(EMsgConnectionType.sms, "OK:MODID", TU1EPA_ATResponseMsg_CommandResult.EResult.OK, ECommandType.U1EPA_ModemID)]
        public void CommandResultGivesResultAndCommand(EMsgConnectionType type, string text,
            TU1EPA_ATResponseMsg_CommandResult.EResult result, ECommandType command)
        {
            TU1EPA_ATResponseMsg_CommandResult msg = Assert.IsType<TU1EPA_ATResponseMsg_CommandResult>(ParseOne(Wire(text, type), type));

            // CommandType marks every such reply as a command result; which command it answers is
            // in ResultCommand.
            Assert.Equal(ECommandType.CommandResult, msg.CommandType);
            Assert.Equal(result, msg.CommandResult);
            Assert.Equal(command, msg.ResultCommand);
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp)]
        [InlineData(EMsgConnectionType.console)]
        public void ResponseGivesItsClass(EMsgConnectionType type)
        {
            // The nine PDSR values are read by position; the eighth is the time multiplier and a
            // ninth value of 1 becomes IgnoreGPS true.
            TU1EPA_ATResponseMsg_PDSR pdsr = Assert.IsType<TU1EPA_ATResponseMsg_PDSR>(ParseOne(Wire("$PDSR=1,30,100,45,2,0,5,3,1", type), type));
            SU1EPA_Command_PDSR p = pdsr.DataToStruct();
            Assert.Equal(1, p.Mode);
            Assert.Equal(30, p.MinimumTime);
            Assert.Equal(100, p.Distance);
            Assert.Equal(45, p.HeadingChange);
            Assert.Equal(3, p.TimeMultiplier);
            Assert.True(p.IgnoreGPS);

            TU1EPA_ATResponseMsg_ModemID modid = Assert.IsType<TU1EPA_ATResponseMsg_ModemID>(ParseOne(Wire("$MODID=3001234567", type), type));
            Assert.Equal(3001234567UL, modid.DataToStruct().ModemID);

            SU1EPA_Command_HeartBeat hb = Assert.IsType<TU1EPA_ATResponseMsg_HeartBeat>(ParseOne(Wire("$HB=60,1,90", type), type)).DataToStruct();
            Assert.Equal(new[] { 60, 1, 90 }, new[] { hb.Period, hb.SendGPS, hb.AcquisitionTimeout });
        }

        [Theory]
        [InlineData(EMsgConnectionType.tcp)]
        public void SynchGivesSyncAndUnitID(EMsgConnectionType type)
        {
            // The frame starts FA F8, then a little-endian 16-bit sync ID, 34 12 giving 0x1234,
            // and a little-endian 32-bit unit ID, 78 56 34 12 giving 0x12345678.
            byte[] data = { 0xFA, 0xF8, 0x34, 0x12, 0x78, 0x56, 0x34, 0x12 };

            TU1EPA_Synch synch = Assert.IsType<TU1EPA_Synch>(ParseOne(data, type));
            Assert.Equal(0x1234, synch.SyncID);
            Assert.Equal(0x12345678UL, synch.UnitID);
            // Although it carries no text, the synch frame is typed as a U1EPA acknowledgement in
            // its header.
            Assert.Equal(EMsgType.U1EPA_Acknowledgement, ((TU1EPA_MsgType)((TU1EPA_MsgInfo)synch.MsgInfo).Header.GetMsgType()).MsgType);
        }

        [Fact]
        public void SynchWithoutUnitIDIsDropped()
        {
            // With a unit ID of zero the frame yields no message at all: AnalysisMsg returns an
            // empty array rather than a synch with ID 0.
            byte[] data = { 0xFA, 0xF8, 0x34, 0x12, 0, 0, 0, 0 };

            Assert.Empty(TMsgParse.GetInstance(EMsgParserType.MsgParser_U1EPA).AnalysisMsg(data, EMsgConnectionType.tcp));
        }

        [Fact]
        public void LineWithoutRTCTimeIsNoPosition()
        {
            // Field 14 is not a time, so the line is a response, not a position.
            string text = Line(0).Replace("20261215103046", "X");

            // The line is still one message, only of the catch-all response class.
            TBaseMsg msg = ParseOne(Wire(text, EMsgConnectionType.tcp), EMsgConnectionType.tcp);
            Assert.IsType<TU1EPA_ATResponseMsg_None>(msg);
        }

        [Fact]
        public void SeveralLinesInOnePacketGiveOneMessageEach()
        {
            // The middle line is a command result and the last a geofence position with field15
            // set to 2; the messages come back in buffer order.
            byte[] data = Wire(Line(0) + "\r\nOK:HB\r\n" + Line(164, "2"), EMsgConnectionType.tcp);

            TBaseMsg[] msgs = TMsgParse.GetInstance(EMsgParserType.MsgParser_U1EPA).AnalysisMsg(data, EMsgConnectionType.tcp);
            Assert.Equal(3, msgs.Length);
            Assert.IsType<TU1EPA_PositionMsg_MsgPos>(msgs[0]);
            Assert.IsType<TU1EPA_ATResponseMsg_CommandResult>(msgs[1]);
            Assert.IsType<TU1EPA_PositionMsg_Geofence>(msgs[2]);
        }
    }
}
