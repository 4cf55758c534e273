/*
 * Base for task progress reports. A report holds the task's ID, type and status, and each subclass
 * supplies its own message text. GetInstance builds the matching report from a running task
 * according to its TaskType.
 */
namespace Cydatro.AVLS.GHost.DeviceTask
{
    public abstract class TTaskReport
    {
        protected uint FTaskID;
        protected ETaskType FTaskType;
        protected ETaskStatus FTaskStatus;

        protected abstract string GetReportMessage();

        public uint TaskID { get { return FTaskID; } }

        public ETaskType TaskType { get { return FTaskType; } }

        public ETaskStatus TaskStatus { get { return FTaskStatus; } }

        /// <summary>
        /// Rebuilt from GetReportMessage on every read.
        /// </summary>
        public string ReportMessage { get { return GetReportMessage(); } }

        /// <summary>
        /// Casts by TaskType, so the task's runtime class must match its type or the cast throws
        /// InvalidCastException; for example, TaskCDD must come from a TTask_CCD. The value none
        /// and any unlisted type return null, which callers have to check.
        /// </summary>
        public static TTaskReport GetInstance(TTask Task)
        {
            switch (Task.TaskType)
            {
                case ETaskType.TaskCDD:
                    {
                        TTask_CCD MyTask = (TTask_CCD)Task;
                        TTaskReport_CCD Report = new TTaskReport_CCD(MyTask.TaskID, MyTask.TaskStatus, MyTask.TotalDataLength, MyTask.CurrentDataLength, MyTask.PackageNumber, MyTask.CCDbuf);

                        return Report;
                    }
                case ETaskType.UpdateFirmware:
                    {
                        TTask_FirmwareUpdate MyTask = (TTask_FirmwareUpdate)Task;
                        TTaskReport_FirmwareUpdate Report = new TTaskReport_FirmwareUpdate(MyTask.TaskID, MyTask.TaskStatus, MyTask.TotalDataLength, MyTask.CurrentDataLength);

                        return Report;
                    }
                case ETaskType.USeries_OTA:
                    {
                        TTask_USeries_OTA MyTask = (TTask_USeries_OTA)Task;
                        TTaskReport_USeries_OTA Report = new TTaskReport_USeries_OTA(MyTask.TaskID, MyTask.TaskStatus, MyTask.DownLoadStep);

                        return Report;
                    }
                case ETaskType.none:
                default:
                    return null;
            }
        }
    }
}
