using System.Net;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.P1;
using Xunit;

namespace GHost.Tests.Parser.P1
{
    public class P1RequestTests
    {
        [Theory]
        [InlineData(EMsgConnectionType.tcp)]
        [InlineData(EMsgConnectionType.udp)]
        [InlineData(EMsgConnectionType.sms)]
        [InlineData(EMsgConnectionType.console)]
        public void RequestIsFramedPerTransport(EMsgConnectionType type)
        {
            byte[] data = new TP1_ATRequestMsg_ModemID(ERequestType.Query).Get_RequestMsg(0x1234, type);

            switch (type)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    Assert.Equal(new byte[] { 0x12, 0x34, 1, 0, 0, 9 }, new byte[] { data[0], data[1], data[2], data[3], data[4], data[5] });
                    Assert.Equal("AT$MODID?", Encoding.ASCII.GetString(data, 6, data.Length - 6));
                    break;
                case EMsgConnectionType.sms:
                    Assert.Equal(Encoding.Unicode.GetBytes("AT$MODID?"), data);
                    break;
                case EMsgConnectionType.console:
                    Assert.Equal(Encoding.ASCII.GetBytes("AT$MODID?\r\n"), data);
                    break;
            }
        }

        [Fact]
        public void RequestsBuildTheirATText()
        {
            SP1_Command_Hosts hosts = new SP1_Command_Hosts { Index = 1, FQDN = SP1_Command_Hosts.EFQDN.IP, IPAddress = IPAddress.Loopback, Port = 5000 };

            Assert.Equal("AT$HOSTS=1,0,127.0.0.1,5000", new TP1_ATRequestMsg_Hosts(hosts, ERequestType.Setting).ToATCommand());
            // An unset address compares without throwing, and equals only another unset one.
            SP1_Command_Hosts unset = new SP1_Command_Hosts { Index = 1, Port = 5000 };
            Assert.True(unset.CompareTo(unset));
            Assert.False(hosts.CompareTo(unset));
            Assert.Equal("AT$HOSTS?", new TP1_ATRequestMsg_Hosts(ERequestType.Query).ToATCommand());
            Assert.Equal("AT$MODID=3001234567", new TP1_ATRequestMsg_ModemID(new SP1_Command_ModemID { ModemID = 3001234567 }, ERequestType.Setting).ToATCommand());
            Assert.Equal(Encoding.ASCII.GetBytes("AT$GPS1\r\n"), new TP1_ATRequestMsg_FreeCommand("AT$GPS1").Get_RequestMsg(1, EMsgConnectionType.console));
            Assert.Equal(new byte[] { 0xFA, 0xF8 }, new TP1_ATRequestMsg_BinaryCommand(new byte[] { 0xFA, 0xF8 }).Get_RequestMsg(1, EMsgConnectionType.console));
            Assert.Null(new TP1_ATRequestMsg_BinaryCommand(new byte[] { 0xFA, 0xF8 }).Get_RequestMsg(1, EMsgConnectionType.tcp));
        }

        [Theory]
        [InlineData("AT$MODID=1", ECommandType.P1_ModemID)]
        [InlineData("AT$apn=internet", ECommandType.P1_APN)]
        [InlineData("AT$BATL=1,2", ECommandType.P1_Batl)]
        [InlineData("AT$PDSR=1", ECommandType.P1_PDSR)]
        [InlineData("AT$SGFSET=1,30", ECommandType.P1_SGFSet)]
        [InlineData("AT$NOSUCH=1", ECommandType.none)]
        public void CommandKeyGivesItsType(string command, ECommandType expected)
        {
            Assert.Equal(expected, TP1_ATRequestMsg.GetCommandType(command));
        }
    }
}
