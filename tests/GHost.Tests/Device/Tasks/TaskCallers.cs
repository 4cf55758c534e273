/*
 * Supplies the test doubles for the task framework: a message carrying text, a number and bytes, a
 * thread-safe log, a task center and three tasks. The center maps a message's text to a task type,
 * builds the matching task, points its SendMsgHandler at the log and enables it; each task then
 * answers DoMsg from the message text. The firmware task sends one line per acknowledgement and
 * restarts its timer on each send. The OTA task sends once and raises EvTimeOut when its timer
 * elapses, and the camera task appends package bytes to a buffer.
 */
using System.Collections.Generic;
using System.IO;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceTask;

namespace GHost.Tests.Device.Tasks
{
    // The caller's part: the minimal classes a program hands to 004's task framework.

    class TestMsg : TBaseMsg
    {
        public readonly string Text;
        /// <summary>
        /// Used by the camera task: the image length in the opening message, the package number in
        /// later ones.
        /// </summary>
        public readonly ushort Number;
        public readonly byte[] Data;

        public TestMsg(string text, ushort number = 0, byte[] data = null)
        {
            Text = text;
            Number = number;
            Data = data;
        }

        public override string DataToString() { return Text; }
    }

    // What happened, in order, from any thread.
    class EventLog
    {
        private readonly List<string> FItems = new List<string>();

        public void Add(string item) { lock (FItems) FItems.Add(item); }

        /// <summary>
        /// Returns a copy taken under the lock, so callers can compare it while tasks still log.
        /// </summary>
        public string[] Items { get { lock (FItems) return FItems.ToArray(); } }
    }

    // Messages "FW", "ACK" and "RESET" belong to the firmware task, "OTA" to the OTA task,
    // "CCD" to the camera task; anything else to none.
    class TestTaskCenter : TTaskCenter_AVL
    {
        /// <summary>
        /// Must be set before a firmware message arrives, because the firmware task's constructor
        /// reads its source type.
        /// </summary>
        public TaskArg_FirmwareUpdate Arg;
        /// <summary>
        /// Handed to the firmware and OTA tasks as their timer interval.
        /// </summary>
        public int TimeOut = 30000;
        public readonly EventLog Log;

        public TestTaskCenter(EventLog log) { Log = log; }

        public override ETaskType GetTaskType(TBaseMsg data, TDeviceNode node)
        {
            string text = ((TestMsg)data).Text;
            if (text == "FW" || text == "ACK" || text == "RESET")
                return ETaskType.UpdateFirmware;
            if (text == "OTA")
                return ETaskType.USeries_OTA;
            if (text == "CCD")
                return ETaskType.TaskCDD;
            return ETaskType.none;
        }

        /// <summary>
        /// The default branch covers the camera type and any other type, and casts the message to
        /// TestMsg.
        /// </summary>
        public override TTask GetTaskInstance(uint TaskID, ETaskType TaskType, TBaseMsg msg, TDeviceNode node)
        {
            TTask task;
            switch (TaskType)
            {
                case ETaskType.UpdateFirmware:
                    task = new FirmwareTask(TaskID, node, Arg, TimeOut);
                    break;
                case ETaskType.USeries_OTA:
                    task = new OtaTask(TaskID, node, TimeOut);
                    break;
                default:
                    task = new CcdTask(TaskID, node, (TestMsg)msg);
                    break;
            }
            // Set before Enable, because the expected logs in TaskTests show each task's first
            // send before its add, so enabling already sends. The lambda reads task only when
            // called, after the switch has assigned it.
            task.SendMsgHandler = delegate(TBaseMsg m, TDeviceNode n) { Log.Add("send " + task.TaskID + " " + m.DataToString()); return true; };
            task.Enable = true;
            return task;
        }
    }

    // Sends one line a step, with its address, and the next one on "ACK".
    class FirmwareTask : TTask_FirmwareUpdate
    {
        private readonly TaskArg_FirmwareUpdate FArg;

        /// <summary>
        /// The empty accessors drop every subscriber, so status changes reach no one.
        /// </summary>
        public override event DeTaskEventHandler EvStatusChange { add { } remove { } }

        public FirmwareTask(uint TaskID, TDeviceNode node, TaskArg_FirmwareUpdate arg, int timeOut)
        {
            FTaskID = TaskID;
            Fnode = node;
            FArg = arg;
            Ftimer.Interval = timeOut;
            Ftimer.Elapsed += TimeInterval;
            // Loads from a path or from the given lines, chosen by SourceType; a failed load
            // leaves the task in TaskError, where DoMsg answers null.
            bool loaded = arg.SourceType == TaskArg_FirmwareUpdate.ESourceType.FilePath ? LoadFile(arg.FirmwarePath) : LoadFile(arg.FirmwareData);
            FTaskStatus = loaded ? ETaskStatus.Waiting : ETaskStatus.TaskError;
        }

        protected override void Send()
        {
            // Past the last line, or when disabled, only the timer is stopped.
            if (!FEnable || FReadInx >= FFirmwareData.Count)
            {
                if (Ftimer != null)
                    Ftimer.Enabled = false;
                return;
            }
            // Address = offset + line index, in four hex digits: offset 0x100 and index 1 give
            // 0101, and with line :20BB the message is 0101::20BB.
            SendMsgHandler(new TestMsg((FArg.AddressOffset + FReadInx).ToString("X4") + ":" + FFirmwareData[FReadInx]), Fnode);
            // Stop followed by Start restarts the timeout from this send.
            Ftimer.Stop();
            Ftimer.Start();
        }

        public override TBaseMsg DoMsg(TBaseMsg msg, TDeviceNode node)
        {
            if (FTaskStatus == ETaskStatus.TaskError)
                return null;
            string text = ((TestMsg)msg).Text;
            if (text == "RESET")
            {
                Ftimer.Enabled = false;
                FTaskStatus = ETaskStatus.Reset;
            }
            else if (text == "ACK")
            {
                // An acknowledgement moves to the next line; after the last line, Finish is set
                // and Send only stops the timer.
                FReadInx++;
                if (FReadInx == FFirmwareData.Count)
                    FTaskStatus = ETaskStatus.Finish;
                Send();
            }
            // Outside TaskError, every text gets OK, unknown ones included.
            return new TestMsg("OK");
        }
    }

    // Sends "OTA" at Begin and times out unanswered.
    class OtaTask : TTask_USeries_OTA
    {
        public override event DeTaskEventHandler EvStatusChange { add { } remove { } }
        public override event DeTaskEventHandler EvTimeOut;

        public OtaTask(uint TaskID, TDeviceNode node, int timeOut)
        {
            FTaskID = TaskID;
            Fnode = node;
            FTaskStatus = ETaskStatus.Waiting;
            Ftimer.Interval = timeOut;
            // Stops the task before raising EvTimeOut, so handlers see the status Stop leaves,
            // which is TaskError in the timeout test.
            Ftimer.Elapsed += delegate
            {
                Stop();
                if (EvTimeOut != null)
                    EvTimeOut(this);
            };
        }

        protected override void Send()
        {
            if (!FEnable)
                return;
            SendMsgHandler(new TestMsg("OTA"), Fnode);
            // Started once per Send and never restarted, so an unanswered OTA task times out one
            // interval after Begin.
            Ftimer.Start();
        }

        public override TBaseMsg DoMsg(TBaseMsg msg, TDeviceNode node)
        {
            // Ignores every message.
            return null;
        }
    }

    // "CCD" with Number = the image's length opens the task; each later "CCD" adds a package.
    class CcdTask : TTask_CCD
    {
        public override event DeTaskEventHandler EvStatusChange { add { } remove { } }

        public CcdTask(uint TaskID, TDeviceNode node, TestMsg header)
        {
            FTaskID = TaskID;
            Fnode = node;
            // The opening message's Number is the image's total length.
            FTotalDataLength = header.Number;
            FCCDbuf = new MemoryStream();
            FTaskStatus = ETaskStatus.Waiting;
        }

        /// <summary>
        /// There is no timer to stop.
        /// </summary>
        public override void Stop() { }

        public override TBaseMsg DoMsg(TBaseMsg msg, TDeviceNode node)
        {
            TestMsg package = (TestMsg)msg;
            FPackageNumber = package.Number;
            // Appends the package bytes; a message with null Data here would throw.
            FCCDbuf.Write(package.Data, 0, package.Data.Length);
            return null;
        }
    }
}
