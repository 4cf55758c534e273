/*
 * Report for a U-series OTA task. It carries the download step, Begin or Done, alongside the base
 * ID and status.
 */
namespace Cydatro.AVLS.GHost.DeviceTask
{
    /// <summary>
    /// U1_OTA的回拋物件
    /// </summary>
    public class TTaskReport_USeries_OTA : TTaskReport
    {
        private EUseries_OTA_DownloadStep FDownloadStep;

        /// <summary>
        /// 回拋下載目前進度
        /// </summary>
        public EUseries_OTA_DownloadStep DownloadStep { get { return FDownloadStep; } }

        public TTaskReport_USeries_OTA(uint TaskID, ETaskStatus TaskStatus, EUseries_OTA_DownloadStep DownloadStep)
        {
            FTaskType = ETaskType.USeries_OTA;
            FTaskID = TaskID;
            FTaskStatus = TaskStatus;
            FDownloadStep = DownloadStep;
        }

        /// <summary>
        /// Always empty; the step is read through DownloadStep.
        /// </summary>
        protected override string GetReportMessage()
        {
            return "";
        }
    }
}
