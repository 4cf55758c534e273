using System;
using System.IO;
using Cydatro.AVLS.GHost.Utility.Application;
using Cydatro.AVLS.GHost.Utility.IO;
using Cydatro.AVLS.GHost.Utility.Power;
using Xunit;

namespace GHost.Tests.Utility
{
    /// <summary>Calls that go through the native stand-in in stubs/native; it records the clock and
    /// shutdown requests in the file WIN32STUB_LOG names.</summary>
    public class WindowsCallTests : IDisposable
    {
        readonly string log = Path.Combine(Path.GetTempPath(), "win32stub-" + Guid.NewGuid().ToString("N") + ".log");

        public WindowsCallTests() { Environment.SetEnvironmentVariable("WIN32STUB_LOG", log); }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("WIN32STUB_LOG", null);
            File.Delete(log);
        }

        string Recorded() { return File.Exists(log) ? File.ReadAllText(log) : ""; }

        [Fact]
        public void GetShortNameGivesAnExistingPathBack()
        {
            string file = Path.GetTempFileName();
            Assert.Equal(file, TIO.GetShortName(file));
            File.Delete(file);
            Assert.Equal("", TIO.GetShortName(file));
        }

        [Fact]
        public void ProcessPriorityIsSetAndReadForReal()
        {
            try
            {
                TSetPriority.SetCurrentProcessPriority(TSetPriority.EPriorityClass.BELOW_NORMAL_PRIORITY_CLASS);
                Assert.Equal(TSetPriority.EPriorityClass.BELOW_NORMAL_PRIORITY_CLASS, TSetPriority.GetCurrentProcessPriority());
                // field 19 of /proc/self/stat is the nice value
                string stat = File.ReadAllText("/proc/self/stat");
                Assert.Equal("10", stat.Substring(stat.LastIndexOf(')') + 2).Split(' ')[16]);
            }
            finally
            {
                TSetPriority.SetCurrentProcessPriority(TSetPriority.EPriorityClass.NORMAL_PRIORITY_CLASS);
            }
            Assert.Equal(TSetPriority.EPriorityClass.NORMAL_PRIORITY_CLASS, TSetPriority.GetCurrentProcessPriority());
        }

        [Fact]
        public void SetSystemTimeAsksForTheLocalTime()
        {
            Assert.True(TSysTime.SetSystemTime(new DateTime(2030, 2, 3, 4, 5, 6, 700)));
            Assert.Equal("SetLocalTime 2030-02-03 04:05:06.000\n", Recorded());
        }

        [Theory]
        [InlineData("關機", "ExitWindowsEx poweroff force")]
        [InlineData("重開", "ExitWindowsEx reboot force")]
        [InlineData("取消", "ExitWindowsEx logoff force")]
        [InlineData("其他", null)]
        public void ComputerControlMapsTheCommandWord(string word, string asked)
        {
            TPowerControl.eventStr = word;
            TPowerControl.eventTime = DateTime.Now.AddSeconds(1);
            TPowerControl.ComputerControl();
            Assert.Equal("", Recorded());
            TPowerControl.eventTime = DateTime.Now.AddSeconds(-1);
            TPowerControl.ComputerControl();
            Assert.Equal(asked == null ? "" : "AdjustTokenPrivileges SeShutdownPrivilege enabled\n" + asked + " reason=0x0\n", Recorded());
        }
    }
}
