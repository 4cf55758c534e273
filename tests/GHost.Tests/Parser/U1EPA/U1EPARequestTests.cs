/*
 * Checks the U1EPA request side in both directions: request message classes that build AT text and
 * the bytes each transport sends, and TU1EPA_ATRequestCommand, which reads an incoming AT command
 * back into its struct. Framed prefixes ASCII text with a big-endian 16-bit length, as a command
 * arrives over tcp or udp, and Make wraps that buffer in a TU1EPA_MsgInfo before asking
 * MakeATRequestCommand for the matching command object.
 */
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA;
using Xunit;

namespace GHost.Tests.Parser.U1EPA
{
    public class U1EPARequestTests
    {
        [Theory]
        [InlineData(EMsgConnectionType.tcp, "AT$GPS1")]
        [InlineData(EMsgConnectionType.udp, "AT$GPS1")]
        [InlineData(EMsgConnectionType.sms, "AT$GPS1")]
        [InlineData(EMsgConnectionType.console, "AT$GPS1\r\n")]
        public void FreeCommandIsSentAsGivenPerTransport(EMsgConnectionType type, string expected)
        {
            // The free command text goes out unchanged on tcp, udp and sms; only console adds
            // CRLF, and the none transport gives null rather than bytes.
            TU1EPA_ATRequestMsg msg = new TU1EPA_ATRequestMsg_FreeCommand("AT$GPS1");

            Assert.Equal(expected, Encoding.ASCII.GetString(msg.Get_RequestMsg(type, Encoding.ASCII)));
            Assert.Null(msg.Get_RequestMsg(EMsgConnectionType.none, Encoding.ASCII));
        }

        [Fact]
        public void RequestsBuildTheirATText()
        {
            SU1EPA_Command_HeartBeat hb = new SU1EPA_Command_HeartBeat { Period = 60, SendGPS = 1, AcquisitionTimeout = 90 };
            SU1EPA_Command_PDSR pdsr = new SU1EPA_Command_PDSR { Mode = 1, MinimumTime = 30, Distance = 100, HeadingChange = 45, Delay = 5, TimeMultiplier = 3, IgnoreGPS = true };
            SU1EPA_Command_Getpds getpds = new SU1EPA_Command_Getpds { Option = 2, Duration = 10, Year = 26, Month = 12, Day = 15, Hour = 8, Minute = 30 };

            // A query is the command name followed by a question mark; a setting writes the
            // struct's values after an equals sign, comma-separated.
            Assert.Equal("AT$HB?", new TU1EPA_ATRequestMsg_HeartBeat(ERequestType.Query).ToATCommand());
            Assert.Equal("AT$HB=60,1,90", new TU1EPA_ATRequestMsg_HeartBeat(hb, ERequestType.Setting).ToATCommand());
            // Destination and the sixth value are left at zero and written as 0, and IgnoreGPS
            // true is written as 1.
            Assert.Equal("AT$PDSR=1,30,100,45,0,0,5,3,1", new TU1EPA_ATRequestMsg_PDSR(pdsr, ERequestType.Setting).ToATCommand());
            Assert.Equal("AT$MODID=3001234567", new TU1EPA_ATRequestMsg_ModemID(new SU1EPA_Command_ModemID { ModemID = 3001234567 }, ERequestType.Setting).ToATCommand());
            Assert.Equal("AT$GETPDS=2,10,26,12,15,8,30", new TU1EPA_ATRequestMsg_Getpds(getpds).ToATCommand());
            // With only Option set, the remaining zero fields are not written at all.
            Assert.Equal("AT$GETPDS=2", new TU1EPA_ATRequestMsg_Getpds(new SU1EPA_Command_Getpds { Option = 2 }).ToATCommand());
            Assert.Equal("AT$MODID?\r\n", Encoding.ASCII.GetString(
                new TU1EPA_ATRequestMsg_ModemID(ERequestType.Query).Get_RequestMsg(EMsgConnectionType.console, Encoding.ASCII)));
        }

        // A command as it comes in over tcp/udp: a 16-bit length, then the AT text.
        static byte[] Framed(string text)
        {
            byte[] body = Encoding.ASCII.GetBytes(text);
            byte[] data = new byte[body.Length + 2];
            // High byte first, then the low byte; the 29-character PDSR command below gives 00 1D.
            data[0] = (byte)(body.Length >> 8);
            data[1] = (byte)body.Length;
            body.CopyTo(data, 2);
            return data;
        }

        static TU1EPA_ATRequestCommand Make(string text)
        {
            byte[] data = Framed(text);
            // An unrecognised command name gives null, as the GPS1 case shows.
            return TU1EPA_ATRequestCommand.MakeATRequestCommand(new TU1EPA_MsgInfo(data, EMsgConnectionType.tcp), data);
        }

        [Fact]
        public void RequestCommandsReadTheirFieldsByPosition()
        {
            // Values are taken by position, so Destination is the fifth and Delay the seventh.
            SU1EPA_Command_PDSR pdsr = Assert.IsType<TU1EPA_ATRequestCommand_PDSR>(Make("AT$PDSR=1,30,100,45,2,0,5,3,1")).DataToStruct();
            Assert.Equal(1, pdsr.Mode);
            Assert.Equal(30, pdsr.MinimumTime);
            Assert.Equal(100, pdsr.Distance);
            Assert.Equal(45, pdsr.HeadingChange);
            Assert.Equal(2, pdsr.Destination);
            Assert.Equal(5, pdsr.Delay);
            Assert.Equal(3, pdsr.TimeMultiplier);
            Assert.True(pdsr.IgnoreGPS);

            // An HB command with just one value still fills Period.
            Assert.Equal(60, Assert.IsType<TU1EPA_ATRequestCommand_HB>(Make("AT$HB=60")).DataToStruct().Period);
            Assert.Equal(3001234567UL, Assert.IsType<TU1EPA_ATRequestCommand_ModemID>(Make("AT$MODID=3001234567")).DataToStruct().ModemID);
            Assert.Equal(ECommandType.U1EPA_Getpds, Make("AT$GETPDS=2").CommandType);
            Assert.Null(Make("AT$GPS1=1"));

            // The fuel command is built with its own constructor; a first value of 0 reads as
            // Enable false and the second becomes Time.
            byte[] fuel = Framed("AT$FUEL=0,15");
            SU1EPA_Command_Fuel f = new TU1EPA_ATRequestCommand_Fuel(new TU1EPA_MsgInfo(fuel, EMsgConnectionType.tcp), fuel).DataToStruct();
            Assert.False(f.Enable);
            Assert.Equal(15, f.Time);
        }

        [Fact]
        public void ModemIDCommandReadsUTF16OnConsole()
        {
            // On console the bytes are UTF-16 with no length prefix, and the modem ID still
            // parses.
            byte[] data = Encoding.Unicode.GetBytes("AT$MODID=3001234567");

            TU1EPA_ATRequestCommand_ModemID cmd = new TU1EPA_ATRequestCommand_ModemID(new TU1EPA_MsgInfo(data, EMsgConnectionType.console), data);
            Assert.Equal(3001234567UL, cmd.DataToStruct().ModemID);
        }
    }
}
