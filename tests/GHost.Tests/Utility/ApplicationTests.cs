/*
 * Runs the utility library's monitoring and timing types, plus a few common helpers, through xUnit
 * tests. Each timing test attaches handlers that bump a counter or set a ManualResetEvent,
 * switches the object on through Enable and waits with a timeout. It switches the object off again
 * before asserting, so a timer that never fires fails the test instead of hanging it. Small nested
 * classes implement the library's interfaces with counters that the assertions read back.
 * CommonToolTests checks value wrappers, IP parsing and member listing by reflection against fixed
 * inputs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using Cydatro.AVLS.GHost.Utility.Application;
using Cydatro.AVLS.GHost.Utility.Common;
using Cydatro.AVLS.GHost.Utility.Net;
using Xunit;

namespace GHost.Tests.Utility
{
    public class MonitorAndTimerTests
    {
        class TPackets : IMonitorObj, IMonitorReport<string>
        {
            int n;
            /// <summary>
            /// Each CollectItems call returns one item whose value counts up 1, 2, 3, so a report's
            /// text shows exactly which collections it contains.
            /// </summary>
            public TMonitorItem[] CollectItems() { return new[] { new TMonitorItem("DeviceCommInput", ++n) }; }
            public string MakeReportFormat(TMonitorItem[] items) { return string.Join(",", items.Select(i => i.ItemName + "=" + i.Value)); }
        }

        /// <summary>
        /// With keep 60000 the third report is expected to hold all three collected items, so items
        /// stay until the keep time runs out; with keep 0 it holds only the newest one.
        /// </summary>
        [Theory]
        [InlineData(60000, "DeviceCommInput=1,DeviceCommInput=2,DeviceCommInput=3")]
        [InlineData(0, "DeviceCommInput=3")]
        public void DataMonitorCollectsAndReportsOnItsInterval(int keep, string third)
        {
            TDataMonitor<string> monitor = new TDataMonitor<string>(100, keep);
            TPackets packets = new TPackets();
            List<string> reports = new List<string>();
            int batches = 0;
            ManualResetEvent done = new ManualResetEvent(false);
            monitor.AddMonitorObj(packets);
            monitor.SetMonitorReport(packets);
            monitor.EvNewReportItems += items => Interlocked.Increment(ref batches);
            // The report event fires on the monitor's own thread, so the list is locked, and done
            // is set as soon as the third report arrives.
            monitor.EvReport += r => { lock (reports) { reports.Add(r); if (reports.Count == 3) done.Set(); } };
            monitor.Enable = true;
            Assert.True(done.WaitOne(5000));
            monitor.Enable = false;
            Assert.Equal(third, reports[2]);
            // At least one item batch is expected per collection, so three reports mean at least
            // three batches.
            Assert.True(batches >= 3);
        }

        class TRule : TScheduleTimer.IScheduleRule
        {
            public int Checks;
            public DateTime GetRunTime() { return DateTime.Now.AddMilliseconds(50); }
            /// <summary>
            /// Returns false on the first check only: Checks goes 1 (false), 2 (true), 3 (true), so
            /// two runs need at least three checks, which is what the test asserts.
            /// </summary>
            public bool RunningCheck() { return ++Checks > 1; }
        }

        [Fact]
        public void ScheduleTimerFiresByItsRule()
        {
            TRule rule = new TRule();
            TScheduleTimer timer = new TScheduleTimer(rule);
            int runs = 0;
            ManualResetEvent twice = new ManualResetEvent(false);
            // Run is raised off the test thread, hence Interlocked; the event is set on the second
            // run.
            timer.Run += (s, e) => { if (Interlocked.Increment(ref runs) == 2) twice.Set(); };
            timer.Enable = true;
            Assert.True(timer.Enable);
            Assert.True(twice.WaitOne(5000));
            timer.Enable = false;
            timer.close();
            Assert.True(rule.Checks >= 3);
        }

        class TSteps : ICheck
        {
            public int Done, Needed;
            /// <summary>
            /// Holds once Done reaches Needed; each ProcedureDo call adds one step.
            /// </summary>
            public bool ProcedureCheck() { return Done >= Needed; }
            public void ProcedureDo() { Done++; }
        }

        /// <summary>
        /// With 3 steps needed, the task is expected to stop after exactly 3; with 1000 needed, the
        /// check never holds before TimerOut is raised.
        /// </summary>
        [Theory]
        [InlineData(3, true)]
        [InlineData(1000, false)]
        public void SmartTaskWorksUntilItsCheckHoldsOrGivesUp(int needed, bool completes)
        {
            TSteps steps = new TSteps { Needed = needed };
            TSmartTask task = new TSmartTask(steps, 2000, 20);
            ManualResetEvent ended = new ManualResetEvent(false);
            bool done = false;
            task.TaskDone += s => { done = true; ended.Set(); };
            task.TimerOut += s => ended.Set();
            Assert.True(ended.WaitOne(10000));
            task.Dispose();
            Assert.Equal(completes, done);
            // Done == 3 shows no step runs after the check holds; Done > 3 shows the task kept
            // stepping until it gave up.
            Assert.True(completes ? steps.Done == 3 : steps.Done > 3);
        }

        class TJob : TDoTask
        {
            public bool Finishes, Stopped;
            public override event TaskEventHandler EvFinishTaskEventHandler;
            public override void DoTask()
            {
                // Completion is raised from another thread after 50 ms, as an asynchronous job
                // would raise it; when Finishes is false it is never raised.
                if (Finishes) new Thread(() => { Thread.Sleep(50); EvFinishTaskEventHandler("result"); }).Start();
            }
            public override void StopTask() { Stopped = true; }
        }

        [Theory]
        [InlineData(true, "result")]
        [InlineData(false, null)]
        public void WaitForTaskReturnsTheResultOrStopsOnTimeout(bool finishes, string result)
        {
            TJob job = new TJob { Finishes = finishes };
            // RunTask waits up to 1000 ms and is expected to return the finish string, or null on
            // timeout.
            Assert.Equal(result, new TWaitForTask().RunTask(1000, job));
            // StopTask is expected only when the wait times out.
            Assert.Equal(!finishes, job.Stopped);
        }

        [Fact]
        public void CounterCallsBackWhenAnIntervalReachesItsCount()
        {
            // 2 + 2 = 4 added in one 200 ms interval reaches the count of 3, so the callback gets
            // 4; a later lone 1 stays below 3 and gives no callback.
            TCounter counter = new TCounter(200, 3);
            List<ulong> seen = new List<ulong>();
            ManualResetEvent fired = new ManualResetEvent(false);
            counter.EvAnnounceOut += n => { seen.Add(n); fired.Set(); };
            counter.Enable = true;
            counter.add(2);
            counter.add(2);
            Assert.True(fired.WaitOne(5000));
            fired.Reset();
            counter.add(1);
            Assert.False(fired.WaitOne(1000));
            counter.Enable = false;
            Assert.Equal(new ulong[] { 4 }, seen);
        }
    }

    public class CommonToolTests
    {
        /// <summary>
        /// An int 5 and a long 5 are expected to differ, so equality depends on the stored type as
        /// well as the value.
        /// </summary>
        [Theory]
        [InlineData(5, 5, true)]
        [InlineData(5, 6, false)]
        [InlineData(5, 5L, false)]
        [InlineData("866", "866", true)]
        public void ObjectUnitEquality(object a, object b, bool equal)
        {
            Assert.Equal(equal, new TObjectUnit(a).Equals(new TObjectUnit(b)));
        }

        [Theory]
        [InlineData("192.168.1.20", "192.168.1.20")]
        [InlineData("10.0.0", "0.0.0.0")]
        public void StringToIPAddress(string text, string address)
        {
            Assert.Equal(address, TNetTool.StringToIPAddress(text).ToString());
        }

        public class TSample
        {
            public string Plate = "ABC-123";
            public string Driver = null;
            public int Speed { get { return 40; } }
        }

        /// <summary>
        /// Driver, whose value is null, is expected to be left out, and the property appears only
        /// when Property is among the requested kinds.
        /// </summary>
        [Theory]
        [InlineData(new[] { MemberTypes.Field }, "Plate=ABC-123")]
        [InlineData(new[] { MemberTypes.Property, MemberTypes.Field }, "Speed=40;Plate=ABC-123")]
        public void ObjInfoListsTheChosenMembersWithValues(MemberTypes[] types, string expected)
        {
            TObjInfo.SObjMember[] members = TObjInfo.GetMemberInfo(new TSample(), types);
            // Sorting on StartsWith("Speed") puts the property first whatever order GetMemberInfo
            // returns; the stable sort keeps the remaining members in their order.
            Assert.Equal(expected, string.Join(";", members.Select(m => m.Name + "=" + m.Value).OrderByDescending(s => s.StartsWith("Speed"))));
        }
    }
}
