/*
 * Checks TXModemProtocol's frame builder and how it reads one-byte replies.
 */
using Cydatro.AVLS.GHost.CommBase;
using Xunit;

namespace GHost.Tests.CommBase
{
    public class XModemTests
    {
        // A 1K frame from data (block number, its complement, SUB padding, checksum of the
        // 1024 bytes sent), and EOT last.
        [Fact]
        public void MakePackageBuildsFrame()
        {
            TXModemProtocol x = new TXModemProtocol();
            byte[] frame = x.MakePackage(new byte[] { 200, 100, 7 }, 1, false);

            // 1028 bytes: start byte, block number, its complement, 1024 data bytes and one
            // checksum byte.
            Assert.Equal(1028, frame.Length);
            // 0xFE is 255 minus block number 1.
            Assert.Equal(new byte[] { 0x02, 1, 0xFE, 200, 100, 7, 0x1A }, new byte[] { frame[0], frame[1], frame[2], frame[3], frame[4], frame[5], frame[6] });
            Assert.Equal(0x1A, frame[1026]);
            // The checksum is the low byte of the sum of all 1024 data bytes: 200+100+7 = 307,
            // plus 1021 SUB bytes of 0x1A (26546), gives 26853, and 26853 mod 256 = 229.
            Assert.Equal(229, frame[1027]);
            Assert.Equal(new byte[] { 0x04 }, x.MakePackage(new byte[] { 1 }, 2, true));
        }

        /// <summary>
        /// A reply is read only when it is a single byte; 0x43 and a two-byte reply both give none.
        /// </summary>
        [Theory]
        [InlineData(new byte[] { 0x15 }, EXModemStatus.StartSending)]
        [InlineData(new byte[] { 0x06 }, EXModemStatus.PackageReceive)]
        [InlineData(new byte[] { 0x18 }, EXModemStatus.StopTransfer)]
        [InlineData(new byte[] { 0x43 }, EXModemStatus.none)]
        [InlineData(new byte[] { 0x06, 0x06 }, EXModemStatus.none)]
        public void DataReceivedReadsControlByte(byte[] reply, EXModemStatus status)
        {
            Assert.Equal(status, new TXModemProtocol().DataReceived(reply).XModemStatus);
        }
    }
}
