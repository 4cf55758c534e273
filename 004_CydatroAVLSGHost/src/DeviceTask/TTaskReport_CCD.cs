/*
 * Progress report for a CCD image task. It copies the task's package number and counts, and keeps
 * a reference to the task's image stream. Its message joins the type, package number, total and
 * current count with commas.
 */
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceTask
{
    public class TTaskReport_CCD : TTaskReport
    {
        /// <summary>
        /// CCD圖檔總筆數
        /// </summary>
        private ushort FTotalDataLength;

        /// <summary>
        /// 目前完成筆數
        /// </summary>
        private long FCurrentDataLength;

        /// <summary>
        /// Binary packet號碼
        /// </summary>
        private ushort FPackageNumber;

        /// <summary>
        /// CCD圖
        /// </summary>
        private MemoryStream FCCDbuf;


        /// <summary>
        /// CCD圖檔總筆數
        /// </summary>
        public ushort TotalDataLength { get { return FTotalDataLength; } }

        /// <summary>
        /// 目前完成筆數
        /// </summary>
        public long CurrentDataLength { get { return FCurrentDataLength; } }

        /// <summary>
        /// Binary packet號碼
        /// </summary>
        public ushort PackageNumber { get { return FPackageNumber; } }

        /// <summary>
        /// CCD圖
        /// </summary>
        public byte[] Image { get { return this.FCCDbuf.ToArray(); } }


        public TTaskReport_CCD(uint TaskID, ETaskStatus TaskStatus, ushort TotalDataLength, long CurrentDataLength, ushort PackageNumber, MemoryStream CCDbuf)
        {
            FTaskType = ETaskType.TaskCDD;
            FTaskID = TaskID;
            FTaskStatus = TaskStatus;
            FTotalDataLength = TotalDataLength;
            FCurrentDataLength = CurrentDataLength;
            FPackageNumber = PackageNumber;
            // The stream is kept by reference, not copied, so Image returns what the task has
            // written up to the moment of reading, as a new array on each call. A null stream
            // makes Image throw.
            FCCDbuf = CCDbuf;
        }

        /// <summary>
        /// For example, type TaskCDD, package 3, total 10 and current 4 give "TaskCDD,3,10,4".
        /// </summary>
        protected override string GetReportMessage()
        {
            string tmp = FTaskType.ToString() + ",";
            tmp = tmp + PackageNumber.ToString() + ",";
            tmp = tmp + TotalDataLength.ToString() + ",";
            tmp = tmp + CurrentDataLength.ToString();
            return tmp;
        }
    }
}
