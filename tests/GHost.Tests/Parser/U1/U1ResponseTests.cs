/*
 * Checks that U1 AT-command replies are parsed into the right message type and rendered text, over
 * tcp with binary frames and over sms and console as plain text. The test builds tcp frames with
 * Response, which joins byte pieces with the helpers brought in from U1ParseTests by the static
 * using. Text transports get the reply as UTF-16 bytes, and each case must yield exactly one
 * message.
 */
using System;
using System.Text;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1;
using Xunit;
using static GHost.Tests.Parser.U1.U1ParseTests;

namespace GHost.Tests.Parser.U1
{
    public class U1ResponseTests
    {
        // A response frame over tcp/udp: transaction id, encoding 1, type 1, 16-bit length, AT text.
        static byte[] Response(string text)
        {
            // The length field is text.Length in characters. ASCII encoding gives one byte per
            // character, so it matches the payload byte count.
            return Cat(Be(9, 2), new byte[] { 1, 1 }, Be((ulong)text.Length, 2), Encoding.ASCII.GetBytes(text));
        }

        [Fact]
        public void DtcResponseOverTcp()
        {
            // Both frames share one buffer, so the parser has to split them using each frame's
            // length field to get two messages.
            TBaseMsg[] msgs = Parse(Cat(Response("AT$OBDGDTC?\r\n$OBDGDTC=2,072A,2727\r\n"), Response("AT$MODID?\r\n$MODID=3001234567\r\n")), EMsgConnectionType.tcp);

            Assert.Equal(2, msgs.Length);
            SU1_Command_OBDGDTC[] dtc = Assert.IsType<TU1_ATResponseMsg_OBDGDTC>(msgs[0]).DataToStruct();
            Assert.Equal(2, dtc.Length);
            Assert.Equal("072A", dtc[0].DTC);
            // TroubleCode is the raw DTC with a letter prefix, so "072A" becomes "P072A" and
            // "2727" becomes "P2727".
            Assert.Equal("P072A", dtc[0].TroubleCode);
            Assert.Equal("P2727", dtc[1].TroubleCode);
            // Over tcp a MODID reply stays a generic None message, while the same reply as text
            // becomes TU1_ATResponseMsg_ModemID.
            Assert.Contains("$MODID=3001234567", Assert.IsType<TU1_ATResponseMsg_None>(msgs[1]).DataToString());
        }

        /// <summary>
        /// Some types echo the raw reply and others render their parsed fields. For SCHED, two
        /// given entries come back followed by an all-zero third. The unknown $XYZ falls back to
        /// None with the line break dropped.
        /// </summary>
        [Theory]
        [InlineData("$MODID=3001234567\r\n", typeof(TU1_ATResponseMsg_ModemID), "$MODID=3001234567\r\n")]
        [InlineData("$HOSTS=1,0,127.0.0.1,8080\r\n", typeof(TU1_ATResponseMsg_Hosts), "U1_Hosts,1,0,127.0.0.1,8080")]
        [InlineData("$PDSR=1,30,100,45,0,0,5,3,1\r\n", typeof(TU1_ATResponseMsg_PDSR), "U1_PDSR,1,30,100,45,0,0,5,3,1")]
        [InlineData("$GPRSEN=1\r\n", typeof(TU1_ATResponseMsg_GPRSEN), "$GPRSEN=1\r\n")]
        [InlineData("$HB=60,1,90\r\n", typeof(TU1_ATResponseMsg_HeartBeat), "U1_HeartBeat,60,1,90")]
        [InlineData("$GFEN=1,2,3,4,1\r\n", typeof(TU1_ATResponseMsg_GFEN), "U1_GFEN, 1,2,3,4,1")]
        [InlineData("$GF=1,0,0,10,50,200,300\r\n", typeof(TU1_ATResponseMsg_GF), "U1_GF, 1,0,0,10,50,200,300")]
        [InlineData("$FORMAT=1\r\n", typeof(TU1_ATResponseMsg_FormatType), "1")]
        [InlineData("$OBDMODE=2\r\n", typeof(TU1_ATResponseMsg_OBDMODE), "2")]
        [InlineData("$OBDRPT=1,1,60,3\r\n", typeof(TU1_ATResponseMsg_OBDRPT), "1,1,60,3,")]
        [InlineData("$SCHED=1,800,60,127\r\n$SCHED=2,1800,30,62\r\n", typeof(TU1_ATResponseMsg_SCHED), "U1_SCHED, 1,800,60,127 2,1800,30,62 0,0,0,0")]
        [InlineData("$PWRM=1,2,3,4,5,600,7,8\r\n", typeof(TU1_ATResponseMsg_PWRM), "1,2,3,4,5,600,7,8")]
        [InlineData("$IPTYPE=1\r\n", typeof(TU1_ATResponseMsg_IPType), "1")]
        [InlineData("$SMSDST=0912345678\r\n", typeof(TU1_ATResponseMsg_SMSDST), "0912345678")]
        [InlineData("$NETCFG=1,0,1\r\n", typeof(TU1_ATResponseMsg_NetConfig), "1,0,1")]
        [InlineData("$APN=hinet,user,pass\r\n", typeof(TU1_ATResponseMsg_APN), "hinet,user,pass")]
        [InlineData("$OBDGDTC=2\r\n$OBDGDTC=2,0133,C123\r\n", typeof(TU1_ATResponseMsg_OBDGDTC), "0133,P0133C123,U0123")]
        [InlineData("OK:PDSR", typeof(TU1_ATResponseMsg_CommandResult), "OK:PDSR")]
        [InlineData("$XYZ=1\r\n", typeof(TU1_ATResponseMsg_None), "$XYZ=1")]
        public void ResponseOverTextIsPickedByCommand(string text, Type expected, string fields)
        {
            foreach (EMsgConnectionType type in new[] { EMsgConnectionType.sms, EMsgConnectionType.console })
            {
                // Assert.Single fails unless the text parses to exactly one message.
                TBaseMsg msg = Assert.Single(Parse(Encoding.Unicode.GetBytes(text), type));
                Assert.IsType(expected, msg);
                Assert.Equal(fields, msg.DataToString());
            }
        }

        // A host reply with no readable address leaves it unset, and that entry still compares.
        [Fact]
        public void HostWithoutAddressCompares()
        {
            // The empty third field stands where the address is read, so nothing is parsed for it.
            SU1_Command_Hosts h = Assert.IsType<TU1_ATResponseMsg_Hosts>(Assert.Single(Parse(Encoding.Unicode.GetBytes("$HOSTS=1,1,,8080\r\n"), EMsgConnectionType.console))).DataToStruct()[0];
            Assert.Null(h.IPAddress);
            // Comparing the entry with itself must return true even when IPAddress is null.
            Assert.True(h.CompareTo(h));
        }
    }
}
