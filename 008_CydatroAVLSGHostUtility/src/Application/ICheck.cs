using System;

namespace Cydatro.AVLS.GHost.Utility.Application
{
    public interface ICheck
    {
        bool ProcedureCheck();
        void ProcedureDo();
    }

    /// <summary>
    /// 收集監視項目資料的接口
    /// </summary>
    public interface IMonitorObj
    {
        /// <summary>
        /// 收集監視項目目前數值
        /// </summary>
        /// <returns></returns>
        TMonitorItem[] CollectItems();
    }

    /// <summary>
    /// 資訊報表格式轉換器
    /// </summary>
    /// <typeparam name="T">監視資訊報表類別</typeparam>
    public interface IMonitorReport<T>
    {
        /// <summary>
        /// 將監視項目記錄轉換為報表格式
        /// </summary>
        /// <param name="MonitorItem">監視項目記錄</param>
        /// <returns></returns>
        T MakeReportFormat(TMonitorItem[] MonitorItem);
    }

    /// <summary>
    /// Internal, so it cannot be used outside this assembly.
    /// </summary>
    enum EDoState
    {
        none,
        Wait,
        done,
        TimeOut
    }



    /// <summary>
    /// Carries only the sender, with no event data.
    /// </summary>
    public delegate void SmartTaskEventHandler(Object Sender);
}
