/*
 * Firmware update progress report. The total and current line counts are copied as plain integers
 * when the report is built, so later progress in the task does not change them.
 */
namespace Cydatro.AVLS.GHost.DeviceTask
{
    public class TTaskReport_FirmwareUpdate : TTaskReport
    {
        /// <summary>
        /// 韌體總筆數
        /// </summary>
        private int FTotalDataLength;

        /// <summary>
        /// 目前完成筆數
        /// </summary>
        private int FCurrentDataLength;

        /// <summary>
        /// 韌體總筆數
        /// </summary>
        public int TotalDataLength { get { return FTotalDataLength; } }

        /// <summary>
        /// 目前完成筆數
        /// </summary>
        public int CurrentDataLength { get { return FCurrentDataLength; } }


        public TTaskReport_FirmwareUpdate(uint TaskID, ETaskStatus TaskStatus, int TotalDataLength, int CurrentDataLength)
        {
            FTaskType = ETaskType.UpdateFirmware;
            FTaskID = TaskID;
            FTaskStatus = TaskStatus;
            FTotalDataLength = TotalDataLength;
            FCurrentDataLength = CurrentDataLength;
        }

        /// <summary>
        /// Always empty, so progress is read only through TotalDataLength and CurrentDataLength.
        /// </summary>
        protected override string GetReportMessage()
        {
            return ""; 
        }
    }
}
