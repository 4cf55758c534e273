namespace Cydatro.AVLS.GHost.DeviceTask
{
    /// <summary>
    /// 任務的類別
    /// </summary>
    public enum ETaskType
    {
        /// <summary>
        /// 沒有任務
        /// </summary>
        none = 0,

        /// <summary>
        /// 要求取得CDD
        /// </summary>
        TaskCDD = 1,

        /// <summary>
        /// 更新韌體
        /// </summary>
        UpdateFirmware = 2,

        /// <summary>
        /// USeries OTA
        /// </summary>
        USeries_OTA = 3,
    }

    /// <summary>
    /// 任務的狀態
    /// </summary>
    public enum ETaskStatus
    {
        /// <summary>
        /// 沒有狀態
        /// </summary>
        none = 0,

        /// <summary>
        /// 任務有誤
        /// </summary>
        TaskError = 1,

        /// <summary>
        /// 等待
        /// </summary>
        Waiting = 2,

        /// <summary>
        /// 任務完成
        /// </summary>
        Finish = 3,


        /// <summary>
        /// 重置
        /// </summary>
        Reset = 4
    }

    /// <summary>
    /// Not referenced by TTask_FirmwareUpdate beyond its initial idle value.
    /// </summary>
    public enum ETaskWorkStatus
    {       
        idle,        //開機
        WaitResponse        //等候回應
    }

    /// <summary>
    /// USeries OTA下載進度
    /// </summary>
    public enum EUseries_OTA_DownloadStep
    {
        Begin = 0,
        Done = 1
    }
}
