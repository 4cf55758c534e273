/*
 * Keeps a rolling in-memory window of sampled values. On each tick, TDataMonitor<T> first drops
 * records older than the keep time. It then asks every registered IMonitorObj for fresh
 * TMonitorItem samples, raises EvNewReportItems once per collector and appends those samples.
 * Last, if both an EvReport subscriber and a converter from SetMonitorReport exist, it passes the
 * whole window to the converter and raises EvReport with the result. The timer starts stopped, and
 * only setting Enable to true begins ticks. Ticks run on thread-pool threads, so collectors and
 * handlers run there too.
 */
using System;
using System.Collections.Generic;
using System.Timers;

namespace Cydatro.AVLS.GHost.Utility.Application
{
    /// <summary>
    /// 監視項目基本資料類別
    /// </summary>
    public class TMonitorItem
    {
        /// <summary>
        /// 監視項目的名稱
        /// </summary>
        private string FItemName;

        /// <summary>
        /// 監視項目記錄的時間
        /// </summary>
        private DateTime FRecordTime;

        /// <summary>
        /// 監視項目的記錄值
        /// </summary>
        private object FValue;

        #region 屬性集合
        /// <summary>
        /// 監視項目的名稱
        /// </summary>
        public string ItemName
        {
            get
            {
                return FItemName;
            }
        }

        /// <summary>
        /// 監視項目記錄的時間
        /// </summary>
        public DateTime RecordTime
        {
            get
            {
                return FRecordTime;
            }
        }

        /// <summary>
        /// 監視項目的記錄值
        /// </summary>
        public object Value
        {
            get
            {
                return FValue;
            }
        }
        #endregion 屬性集合

        /// <summary>
        /// RecordTime is taken from DateTime.Now here, so a sample's age counts from when the
        /// collector built it, not from when the monitor stored it.
        /// </summary>
        public TMonitorItem(string ItemName, object Value)
        {
            FItemName = ItemName;
            FRecordTime = DateTime.Now;
            FValue = Value;
        }

    }

    /// <summary>
    /// 資料監視類別
    /// </summary>
    /// <typeparam name="T">監視資訊報表類別</typeparam>
    public class TDataMonitor<T>
    {
        #region property

        /// <summary>
        /// 取得或設定監視程序的啟動狀態
        /// </summary>
        public bool Enable
        {
            get
            {
                // Enable maps straight onto the timer: true starts repeating ticks and false stops
                // them. Recorded items and registered collectors are kept either way.
                return FCheckTime.Enabled;
            }
            set
            {
                FCheckTime.Enabled = value;
            }
        }

        #endregion property

        #region 報表事件
        /// <summary>
        /// 報表事件處理函數
        /// </summary>
        /// <param name="Report">監視資訊報表</param>
        public delegate void ReportEventHandler(T Report);

        /// <summary>
        /// 紀錄事件處理函數
        /// </summary>
        /// <param name="Items">監視項目目前數值</param>
        public delegate void ReportItemEventHandler(TMonitorItem[] Items);

        /// <summary>
        /// 報表事件
        /// </summary>
        public event ReportEventHandler EvReport;

        /// <summary>
        /// 新收集到的監視項目目前數值的事件
        /// </summary>
        public event ReportItemEventHandler EvNewReportItems;

        #endregion 報表事件

        #region private member
        /// <summary>
        /// 監視項目記錄
        /// </summary>
        private List<TMonitorItem> FMonitorRecord;

        /// <summary>
        /// 收集監視項目資料的集合
        /// </summary>
        private List<IMonitorObj> FMonitorObj;

        /// <summary>
        /// 檢查函式
        /// </summary>
        private System.Timers.Timer FCheckTime;

        /// <summary>
        /// 資訊報表格式轉換器
        /// </summary>
        private IMonitorReport<T> FMonitorReport;

        /// <summary>
        /// 監視項保留時間(Millisecond)(預設為2分鐘)
        /// </summary>
        private int FKeepRecordInTime = 1000 *60* 2;
        #endregion  private member

        #region 建構子
        /// <summary>
        /// 建構式
        /// </summary>
        /// <param name="Interval">執行檢查的間隔時間(單位：Millisecond)</param>
        public TDataMonitor(double Interval)
        {
            // Keeps the default keep time of two minutes, 120000 ms.
            init(Interval);
        }

        /// <summary>
        /// 建構式
        /// </summary>
        /// <param name="Interval">執行檢查的間隔時間(單位：Millisecond)</param>
        /// <param name="KeepRecordInTime">MonitorItem保留時間(單位：Millisecond)</param>
        public TDataMonitor(double Interval, int KeepRecordInTime)
        {
            // Set before init. With zero or a negative value the cutoff falls at or after now, so
            // each tick prunes every record from earlier ticks.
            FKeepRecordInTime = KeepRecordInTime;

            init(Interval);
        }
        #endregion 建構子

        #region method
        /// <summary>
        /// init
        /// </summary>
        /// <param name="Interval"></param>
        private void init(double Interval)
        {
            //實體化紀錄集合
            FMonitorRecord = new List<TMonitorItem>();

            //實體化監視項目
            FMonitorObj = new List<IMonitorObj>();

            //實體化並設定檢查時間
            FCheckTime = new System.Timers.Timer(Interval);

            //指定檢查的事件
            FCheckTime.Elapsed += new ElapsedEventHandler(FCheckTime_Elapsed);
        }

        /// <summary>
        /// 執行檢查
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FCheckTime_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            //移除已超過記錄保留時間的資料
            RemoveOverTimeRecord(FKeepRecordInTime);

            TMonitorItem[] mi;

            //開始進行收集
            foreach (IMonitorObj o in FMonitorObj)
            {
                // A collector may return null. Handlers then receive the null array, and Add
                // ignores it.
                mi = o.CollectItems();//收集紀錄

                // Raised once per collector, before its items join the record, so each handler
                // call sees only that collector's new batch.
                if (EvNewReportItems != null) EvNewReportItems(mi);//引發事件

                Add(mi);//本地端記錄
            }
            
            //產生報表資訊,引發事件
            if (EvReport != null)
            {
                // A report is built only when there is both a listener and a converter. Without
                // them, records still accumulate and are pruned.
                if (FMonitorReport != null)
                {
                    // ToArray hands the converter a snapshot of the window. With a 1000 ms
                    // interval and the two-minute default, that is about the last 120 ticks of
                    // samples.
                    EvReport(FMonitorReport.MakeReportFormat(FMonitorRecord.ToArray()));
                }
            }
        }

        /// <summary>
        /// 移除記錄
        /// </summary>
        /// <param name="Time">移除時間之前的記錄(單位：Millisecond)</param>
        private void RemoveOverTimeRecord(int Time)
        {
            // Example: with Time = 120000 and now at 10:02:00, the cutoff is 10:00:00. An item
            // stamped 09:59:59 is removed, while one stamped exactly 10:00:00 stays because the
            // test is strictly less-than.
            DateTime LastTimePoint = DateTime.Now.AddMilliseconds(-1 * Time);//最後的時間點            

            FMonitorRecord.RemoveAll(delegate(TMonitorItem aItem)
            {
                if (aItem.RecordTime < LastTimePoint)
                    return true;
                else
                    return false;
            });

        }

        /// <summary>
        /// 新增記錄
        /// </summary>
        /// <param name="Items"></param>
        private void Add(TMonitorItem[] Items)
        {
            // Null batches are skipped, and empty ones add nothing.
            if (Items == null) return;

            foreach(TMonitorItem t in Items)
            {
                FMonitorRecord.Add(t);
            }
        }

        /// <summary>
        /// 註冊收集監視項目資料的接口
        /// </summary>
        /// <param name="MonitorObj">監視項目</param>
        public void AddMonitorObj(IMonitorObj MonitorObj)
        {
            // There is no duplicate check, so a collector registered twice is sampled twice per
            // tick.
            FMonitorObj.Add(MonitorObj);
        }

        /// <summary>
        /// 移除已註冊的監視項目
        /// </summary>
        /// <param name="MonitorObj">監視項目</param>
        /// <returns>true/false</returns>
        public bool DelMonitorObj(IMonitorObj MonitorObj)
        {
            // Removes only the first matching registration and returns false if none is found.
            return FMonitorObj.Remove(MonitorObj);
        }

        /// <summary>
        /// 設定報表格式的轉換器
        /// </summary>
        /// <param name="MonitorReport">報表格式的轉換器</param>
        public void SetMonitorReport(IMonitorReport<T> MonitorReport)
        {
            // Passing null stops report generation while collection and pruning go on.
            FMonitorReport = MonitorReport;
        }

        #endregion method
    }
}
