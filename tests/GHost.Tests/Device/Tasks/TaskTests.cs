/*
 * Drives TestTaskCenter through DoTask and checks the ordered event log it fills: task sends, task
 * adds and removes, and task reports described by report kind with the node's port. Each test
 * feeds messages for one or two nodes and compares the whole log, so the order of send, add and
 * report entries is part of what is checked. Covered cases are one task per node, line-by-line
 * firmware from a file or from lines, camera image reports, timeouts of unanswered tasks, and
 * restart on reset.
 */
using System.IO;
using System.Threading;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceTask;
using Xunit;

namespace GHost.Tests.Device.Tasks
{
    public class TaskTests
    {
        static readonly TDeviceNode Node1 = new TDeviceNode_Console(1, EDeviceType.U1EPA);
        static readonly TDeviceNode Node2 = new TDeviceNode_Console(2, EDeviceType.U1EPA);

        /// <summary>
        /// Firmware reports show sent/total lines, OTA reports their download step, and others
        /// their ReportMessage. For example, a new two-line firmware task gives "report 1 Waiting
        /// 0/2".
        /// </summary>
        static string Describe(TTaskReport r)
        {
            string head = "report " + r.TaskID + " " + r.TaskStatus + " ";
            if (r is TTaskReport_FirmwareUpdate f)
                return head + f.CurrentDataLength + "/" + f.TotalDataLength;
            if (r is TTaskReport_USeries_OTA o)
                return head + o.DownloadStep;
            return head + r.ReportMessage;
        }

        static TestTaskCenter NewCenter(EventLog log)
        {
            TestTaskCenter center = new TestTaskCenter(log);
            // Reports, adds and removes go into the same log as the tasks' sends.
            center.TaskReportHandler += (r, n) => log.Add(Describe(r) + " @" + ((TDeviceNode_Console)n).Port);
            center.OnTaskAdd += t => log.Add("add " + t.TaskID);
            center.OnTaskRemove += t => log.Add("remove " + t.TaskID + " " + t.TaskStatus);
            return center;
        }

        static TBaseMsg Msg(string text) { return new TestMsg(text); }

        // DoTask: a task per type and node, created on the node's first message (null back), fed
        // the later ones (its reply back); a message of no task comes back as it is.
        [Fact]
        public void DoTaskKeepsOneTaskPerNode()
        {
            EventLog log = new EventLog();
            TestTaskCenter center = NewCenter(log);
            center.Arg = new TaskArg_FirmwareUpdate(new[] { "A", "B" }, 0);
            TBaseMsg other = Msg("GPS");

            // A message that no task type claims comes back as the same object.
            Assert.Same(other, center.DoTask(other, Node1));
            Assert.Null(center.DoTask(Msg("FW"), Node1));
            // The same type on another node gets its own task, with the next ID.
            Assert.Null(center.DoTask(Msg("FW"), Node2));
            Assert.Equal("OK", center.DoTask(Msg("ACK"), Node2).DataToString());

            Assert.Equal(2u, center.findTask(Node2).TaskID);
            // Each new task logs its first line before it is added, then two reports. Only node
            // 2's task was acknowledged, so only it sent B.
            Assert.Equal(new[] {
                "send 1 0000:A", "add 1", "report 1 Waiting 0/2 @1", "report 1 Waiting 0/2 @1",
                "send 2 0000:A", "add 2", "report 2 Waiting 0/2 @2", "report 2 Waiting 0/2 @2",
                "send 2 0001:B", "report 2 Waiting 1/2 @2" }, log.Items);
            // Stopped so their timers do not run on after the test.
            center.findTask(Node1).Stop();
            center.findTask(Node2).Stop();
        }

        // Firmware from a file (blank lines dropped, lines trimmed) or from lines, sent with the
        // address offset one line an acknowledgement, until Finish removes the task.
        [Theory]
        [InlineData(true)]
        [InlineData(false)]
        public void FirmwareUpdateSendsLineByLine(bool fromFile)
        {
            EventLog log = new EventLog();
            TestTaskCenter center = NewCenter(log);
            string path = Path.GetTempFileName();
            try
            {
                // A leading space, a trailing space and a blank line; the expected log shows two
                // trimmed lines loaded.
                File.WriteAllText(path, " :10AA \r\n\r\n:20BB\r\n");
                // Both sources give the same two lines, and offset 0x100 makes the first address
                // 0100.
                center.Arg = fromFile ? new TaskArg_FirmwareUpdate(path, 0x100) : new TaskArg_FirmwareUpdate(new[] { ":10AA", ":20BB" }, 0x100);

                Assert.Null(center.DoTask(Msg("FW"), Node1));
                center.DoTask(Msg("ACK"), Node1);
                // The second acknowledgement ends the data, and its reply is still OK.
                Assert.Equal("OK", center.DoTask(Msg("ACK"), Node1).DataToString());
            }
            finally
            {
                File.Delete(path);
            }

            // Finish removed the task, after the Finish 2/2 report.
            Assert.Null(center.findTask(Node1));
            Assert.Equal(new[] {
                "send 1 0100::10AA", "add 1", "report 1 Waiting 0/2 @1", "report 1 Waiting 0/2 @1",
                "send 1 0101::20BB", "report 1 Waiting 1/2 @1",
                "report 1 Finish 2/2 @1", "remove 1 Finish" }, log.Items);
        }

        // A camera task's report gives its package number, the image's total and current length,
        // and the image so far.
        [Fact]
        public void CcdReportCarriesImage()
        {
            EventLog log = new EventLog();
            TestTaskCenter center = NewCenter(log);
            byte[] image = null;
            // Keeps only the image from the latest report.
            center.TaskReportHandler += (r, n) => image = ((TTaskReport_CCD)r).Image;

            // The opening message has total length 5 and no data, so the first reports show
            // package 0 and length 0.
            center.DoTask(new TestMsg("CCD", 5), Node1);
            // Package 1 carries three bytes, so the report shows package 1 of 5 with 3 bytes, and
            // the image so far.
            center.DoTask(new TestMsg("CCD", 1, new byte[] { 1, 2, 3 }), Node1);

            Assert.Equal(new byte[] { 1, 2, 3 }, image);
            Assert.Equal(new[] {
                "add 1", "report 1 Waiting TaskCDD,0,5,0 @1", "report 1 Waiting TaskCDD,0,5,0 @1",
                "report 1 Waiting TaskCDD,1,5,3 @1" }, log.Items);
        }

        // A task the device leaves unanswered times out: TaskError and EvTimeOut; the node's next
        // message reports the error, removes the task and comes back to the caller.
        [Theory]
        [InlineData("FW", "0000:A")]
        [InlineData("OTA", "OTA")]
        public void UnansweredTaskTimesOut(string start, string sent)
        {
            EventLog log = new EventLog();
            TestTaskCenter center = NewCenter(log);
            // A short timeout, so the unanswered task expires quickly.
            center.TimeOut = 300;
            bool firmware = start == "FW";
            center.Arg = new TaskArg_FirmwareUpdate(new[] { "A", "B" }, 0);
            ManualResetEvent timedOut = new ManualResetEvent(false);
            // The task is created inside DoTask, so its EvTimeOut is hooked at the moment it is
            // added.
            center.OnTaskAdd += t =>
            {
                if (t is TTask_FirmwareUpdate f) f.EvTimeOut += x => { log.Add("timeout " + x.TaskID + " " + x.TaskStatus); timedOut.Set(); };
                if (t is TTask_USeries_OTA o) o.EvTimeOut += x => { log.Add("timeout " + x.TaskID + " " + x.TaskStatus); timedOut.Set(); };
            };

            center.DoTask(Msg(start), Node1);
            Assert.True(timedOut.WaitOne(5000));
            // A message after the timeout: the center reports the error, removes the task and
            // returns this same message.
            TBaseMsg late = Msg(firmware ? "ACK" : "OTA");
            Assert.Same(late, center.DoTask(late, Node1));

            string waiting = firmware ? "0/2" : "Begin";
            // The firmware error report shows 0/0 lines; the OTA one still shows Begin.
            string error = firmware ? "0/0" : "Begin";
            Assert.Equal(new[] {
                "send 1 " + sent, "add 1", "report 1 Waiting " + waiting + " @1", "report 1 Waiting " + waiting + " @1",
                "timeout 1 TaskError", "report 1 TaskError " + error + " @1", "remove 1 TaskError" }, log.Items);
            Assert.Null(center.findTask(Node1));
        }

        // Reset drops the task and starts a fresh one with a new ID from the first line.
        [Fact]
        public void ResetRestartsTask()
        {
            EventLog log = new EventLog();
            TestTaskCenter center = NewCenter(log);
            center.Arg = new TaskArg_FirmwareUpdate(new[] { "A", "B" }, 0);

            center.DoTask(Msg("FW"), Node1);
            center.DoTask(Msg("ACK"), Node1);
            // RESET still gets the old task's OK while the center swaps in a new task.
            Assert.Equal("OK", center.DoTask(Msg("RESET"), Node1).DataToString());

            TTask task = center.findTask(Node1);
            // The replacement has ID 2 and starts again from line A.
            Assert.Equal(2u, task.TaskID);
            Assert.Equal(new[] {
                "send 1 0000:A", "add 1", "report 1 Waiting 0/2 @1", "report 1 Waiting 0/2 @1",
                "send 1 0001:B", "report 1 Waiting 1/2 @1",
                "remove 1 Reset",
                "send 2 0000:A", "add 2", "report 2 Waiting 0/2 @1", "report 2 Waiting 0/2 @1" }, log.Items);
            // Stops the new task's timer.
            task.Stop();
        }
    }
}
