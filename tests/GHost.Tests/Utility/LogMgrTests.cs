/*
 * Tests TLogMgr by writing into a fresh temporary directory and reading the files back. The first
 * test pins the file name that each save rule produces and the timestamped line format. The second
 * plugs one class in as layout, level filter and custom file-name rule. The third checks that
 * event handlers still run while logging is disabled and that the auto-save timer writes the file
 * once it is enabled.
 */
using System;
using System.IO;
using System.Threading;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Xunit;

namespace GHost.Tests.Utility
{
    /// <summary>TLogMgr builds its paths with backslashes: these run under MONO_IOMAP=all.</summary>
    public class LogMgrTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "log-" + Guid.NewGuid().ToString("N"));

        public void Dispose() { if (Directory.Exists(dir)) Directory.Delete(dir, true); }

        /// <summary>
        /// One class serves all three hooks: lines become "parameter:msg", a record passes when its
        /// int parameter is at least LogLevel, and the file is named after the parameter.
        /// </summary>
        class TLayOut : TLogMgr.IMsgLayOut, TLogMgr.ILogLevel, TLogMgr.ISaveRule
        {
            public string StrLayOut(TLogMgr.SLogRecord Record) { return Record.parameter + ":" + Record.msg; }
            public bool CompareLevel(object Sender, object Parameter) { return (int)Parameter >= ((TLogMgr)Sender).LogLevel; }
            public string GetFileName(string Path, DateTime Time, object Parameter) { return Path + "\\level" + Parameter + ".log"; }
        }

        static string Day(int offset, string format) { return DateTime.Now.Date.AddDays(offset).ToString(format); }

        /// <summary>
        /// Sequential keeps the given name and falls back to the date plus .txt when it is null;
        /// perDay and perWeek put a date after the base name with .txt; perMonth uses yyyyMM.
        /// </summary>
        [Theory]
        [InlineData(TLogMgr.ESaveRule.sequential, "gps.log", "gps.log")]
        [InlineData(TLogMgr.ESaveRule.sequential, null, "{day}.txt")]
        [InlineData(TLogMgr.ESaveRule.perDay, "gps.log", "gps{day}.txt")]
        [InlineData(TLogMgr.ESaveRule.perWeek, "gps.log", "gps{week}.txt")]
        [InlineData(TLogMgr.ESaveRule.perMonth, null, "{month}.txt")]
        public void AddLogWritesToTheRulesFile(TLogMgr.ESaveRule rule, string name, string expected)
        {
            TLogMgr log = new TLogMgr(dir + "\\logs", name, true, rule, 2);
            DateTime before = DateTime.Now;
            // With the last argument 2, the first AddLog is expected to return false and the
            // second true, and both lines end up in the file.
            Assert.False(log.AddLog("first", null));
            Assert.True(log.AddLog("second", null));
            expected = expected.Replace("{day}", Day(0, "yyyyMMdd")).Replace("{month}", Day(0, "yyyyMM"))
                .Replace("{week}", Day(7 - (int)DateTime.Now.DayOfWeek, "yyyyMMdd"));
            string[] lines = File.ReadAllLines(Path.Combine(dir, "logs", expected));
            Assert.Equal(2, lines.Length);
            // Each line starts with a 19-character yyyy/MM/dd HH:mm:ss stamp, then a space and the
            // message.
            Assert.Equal(" first", lines[0].Substring(19));
            Assert.EndsWith(" second", lines[1]);
            // The stamp drops fractions of a second, so the lower bound is one second before the
            // call.
            Assert.InRange(DateTime.ParseExact(lines[0].Substring(0, 19), "yyyy/MM/dd HH:mm:ss", null), before.AddSeconds(-1), DateTime.Now);
        }

        [Fact]
        public void LayoutLevelAndCustomRuleDecideWhatIsWrittenWhere()
        {
            TLogMgr log = new TLogMgr(dir, null, true, TLogMgr.ESaveRule.Customer, 1);
            TLayOut l = new TLayOut();
            log.SetMsgLayOut(l);
            log.SetLogLevel(l);
            log.SetCustomSaveRule(l);
            // With LogLevel 2, parameter 3 passes CompareLevel and parameter 1 is dropped.
            log.LogLevel = 2;
            Assert.False(log.AddLog("low", 1));
            Assert.True(log.AddLog("high", 3));
            Assert.Equal(new[] { "3:high" }, File.ReadAllLines(Path.Combine(dir, "level3.log")));
            // Only level3.log exists; the dropped record created no file.
            Assert.Single(Directory.GetFiles(dir));
        }

        [Fact]
        public void AutoSaveWritesOnItsIntervalAndEventsReachTheHandler()
        {
            // Logging starts disabled, so the first AddLog writes nothing, while AddEvent still
            // reaches the handler.
            TLogMgr log = new TLogMgr(dir, "auto.log", false, TLogMgr.ESaveRule.sequential, 0);
            ManualResetEvent raised = new ManualResetEvent(false);
            string seen = null;
            log.AddLogEventHandler += delegate (TLogMgr.SLogRecord r) { seen = r.msg; raised.Set(); };
            log.AddLog("disabled");
            log.AddEvent("event only");
            Assert.True(raised.WaitOne(2000));
            Assert.Equal("event only", seen);
            log.AutoSaveInterval = 100;
            log.Enable = true;
            log.AddLog("kept");
            string file = Path.Combine(dir, "auto.log");
            // Polls for up to 5 s while the 100 ms auto-save timer writes the file.
            for (int i = 0; i < 50 && !File.Exists(file); i++) Thread.Sleep(100);
            log.Enable = false;
            Assert.EndsWith(" kept", File.ReadAllText(file).TrimEnd());
            // One line only: the record added while logging was disabled is never written later.
            Assert.Single(File.ReadAllLines(file));
        }
    }
}
