/*
 * Tests TiniFile against a temporary INI file written in the constructor and deleted in Dispose;
 * xUnit creates a new instance for each test, so each test starts from an unchanged file. One
 * section holds a report key, and the other holds one key per convertible type plus a key whose
 * value cannot be converted.
 */
using System;
using System.IO;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Xunit;

namespace GHost.Tests.Utility
{
    public class IniFileTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "ini-" + Guid.NewGuid().ToString("N"));
        readonly string file;
        readonly TiniFile ini = new TiniFile();

        public IniFileTests()
        {
            Directory.CreateDirectory(dir);
            file = Path.Combine(dir, "RaldaDex.INI");
            // CRLF line endings; the values reach beyond narrower types, for example a UInt64
            // above long's maximum.
            File.WriteAllText(file, "[Report]\r\nReportID_1=Daily\r\n\r\n[Types]\r\nBool=True\r\nByte=200\r\nDouble=2.5\r\nInt16=-300\r\nInt32=70000\r\nInt64=5000000000\r\nSByte=-5\r\nSingle=1.25\r\nUInt16=60000\r\nUInt32=4000000000\r\nUInt64=18000000000000000000\r\nString=text\r\nBad=x\r\n");
        }

        public void Dispose() { Directory.Delete(dir, true); }

        [Fact]
        public void GetINIReadsAKeyElseTheDefault()
        {
            Assert.Equal("Daily", ini.GetINI("Report", "ReportID_1", "-1", file));
            Assert.Equal("-1", ini.GetINI("Report", "ReportID_2", "-1", file));
        }

        /// <summary>
        /// Bad=x cannot become an int, so the default "7" is expected, converted to the int 7.
        /// </summary>
        [Theory]
        [InlineData("Bool", typeof(bool), true)]
        [InlineData("Byte", typeof(byte), (byte)200)]
        [InlineData("Double", typeof(double), 2.5)]
        [InlineData("Int16", typeof(short), (short)-300)]
        [InlineData("Int32", typeof(int), 70000)]
        [InlineData("Int64", typeof(long), 5000000000L)]
        [InlineData("SByte", typeof(sbyte), (sbyte)-5)]
        [InlineData("Single", typeof(float), 1.25f)]
        [InlineData("UInt16", typeof(ushort), (ushort)60000)]
        [InlineData("UInt32", typeof(uint), 4000000000u)]
        [InlineData("UInt64", typeof(ulong), 18000000000000000000ul)]
        [InlineData("String", typeof(string), "text")]
        [InlineData("Bad", typeof(int), 7)]
        public void GetINIIntoValueConvertsToTheType(string key, Type type, object expected)
        {
            Assert.Equal(expected, ini.GetINIIntoValue("Types", key, "7", file, type));
        }

        [Fact]
        public void WriteINIChangesAKey()
        {
            // WriteINI is expected to return non-zero on success, and the new value reads back
            // from the same file.
            Assert.NotEqual(0, ini.WriteINI("Report", "ReportID_1", "Weekly", file));
            Assert.Equal("Weekly", ini.GetINI("Report", "ReportID_1", "-1", file));
        }
    }
}
