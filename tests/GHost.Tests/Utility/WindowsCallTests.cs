using System.IO;
using Cydatro.AVLS.GHost.Utility.Application;
using Cydatro.AVLS.GHost.Utility.IO;
using Xunit;

namespace GHost.Tests.Utility
{
    /// <summary>Calls that go through the native stand-in in stubs/native; it gives short path names
    /// and sets this process's priority class for real.</summary>
    public class WindowsCallTests
    {
        [Fact]
        public void GetShortNameGivesAnExistingPathBack()
        {
            string file = Path.GetTempFileName();
            Assert.Equal(file, TIO.GetShortName(file));
            File.Delete(file);
            Assert.Equal("", TIO.GetShortName(file));
        }

        [Fact]
        public void ProcessPriorityIsSetAndReadBack()
        {
            try
            {
                TSetPriority.SetCurrentProcessPriority(TSetPriority.EPriorityClass.BELOW_NORMAL_PRIORITY_CLASS);
                Assert.Equal(TSetPriority.EPriorityClass.BELOW_NORMAL_PRIORITY_CLASS, TSetPriority.GetCurrentProcessPriority());
            }
            finally
            {
                TSetPriority.SetCurrentProcessPriority(TSetPriority.EPriorityClass.NORMAL_PRIORITY_CLASS);
            }
        }
    }
}
