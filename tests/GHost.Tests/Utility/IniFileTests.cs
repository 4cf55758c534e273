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
            File.WriteAllText(file, "; settings\r\n[Report]\r\nReportID_1 = Daily\r\nReportID_2=\"Speed, over\"\r\n\r\n[Types]\r\nBool=True\r\nByte=200\r\nDouble=2.5\r\nInt16=-300\r\nInt32=70000\r\nInt64=5000000000\r\nSByte=-5\r\nSingle=1.25\r\nUInt16=60000\r\nUInt32=4000000000\r\nUInt64=18000000000000000000\r\nString=text\r\nBad=x\r\n");
        }

        public void Dispose() { Directory.Delete(dir, true); }

        [Theory]
        [InlineData("Report", "ReportID_1", "Daily")]
        [InlineData("REPORT", "reportid_2", "Speed, over")]
        [InlineData("Report", "ReportID_3", "-1")]
        [InlineData("Other", "ReportID_1", "-1")]
        public void GetINIReadsTheFileIgnoringCase(string section, string key, string expected)
        {
            Assert.Equal(expected, ini.GetINI(section, key, "-1", file));
        }

        [Fact]
        public void GetINIGivesTheDefaultWithoutTheFileAndTakesBackslashes()
        {
            Assert.Equal("-1", ini.GetINI("Report", "ReportID_1", "-1", Path.Combine(dir, "none.ini")));
            Assert.Equal("Daily", ini.GetINI("Report", "ReportID_1", "-1", dir + "\\raldadex.ini"));
        }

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
        [InlineData("Missing", typeof(double), 7.0)]
        public void GetINIIntoValueConvertsToTheType(string key, Type type, object expected)
        {
            Assert.Equal(expected, ini.GetINIIntoValue("Types", key, "7", file, type));
        }

        [Fact]
        public void WriteINIAddsAndChangesKeys()
        {
            Assert.NotEqual(0, ini.WriteINI("report", "REPORTID_1", "Weekly", file));
            Assert.NotEqual(0, ini.WriteINI("Report", "ReportID_3", "Stops", file));
            Assert.NotEqual(0, ini.WriteINI("New", "Key", "1", file));
            Assert.Equal("Weekly", ini.GetINI("Report", "ReportID_1", "-1", file));
            Assert.Equal("Stops", ini.GetINI("Report", "ReportID_3", "-1", file));
            Assert.Equal("1", ini.GetINI("New", "Key", "-1", file));
            string text = File.ReadAllText(file);
            Assert.Contains("[Report]\r\nReportID_1=Weekly\r\nReportID_2=\"Speed, over\"\r\nReportID_3=Stops\r\n\r\n[Types]", text);
            Assert.EndsWith("Bad=x\r\n[New]\r\nKey=1\r\n", text);
            ini.WriteINI("Report", "ReportID_3", null, file);
            Assert.Equal("-1", ini.GetINI("Report", "ReportID_3", "-1", file));
        }
    }
}
