using System;
using System.Collections.Generic;

namespace Cydatro.AVLS.GHost.Utility.Application
{
    /// <summary>
    /// 提供Windows API的資訊
    /// </summary>
    public class TSysInfo:IMonitorObj
    {
        /// <summary>
        /// The counter of the item currently being read; each item keeps its own counter.
        /// </summary>
        private System.Diagnostics.PerformanceCounter FProcessorUsage;

        private Dictionary<TSysInfoItem, System.Diagnostics.PerformanceCounter> FCounters = new Dictionary<TSysInfoItem, System.Diagnostics.PerformanceCounter>();

        private List<TSysInfoItem> FSysInfoItemsList = new List<TSysInfoItem>();

        #region 建構子
        /// <summary>
        /// 建構子
        /// </summary>
        public TSysInfo()
        {
            FProcessorUsage = new System.Diagnostics.PerformanceCounter();
        }
        #endregion 建構子

        #region method
        /// <summary>
        /// 新增
        /// </summary>
        /// <param name="Item">物件</param>
        public void AddItem(TSysInfoItem Item)
        {
            FSysInfoItemsList.Add(Item);
        }       

        /// <summary>
        /// 清除所有的項目
        /// </summary>
        public void Clear()
        {
            FSysInfoItemsList.Clear();
            FCounters.Clear();
        }

        /// <summary>
        /// Items that fail to read are left out, so the result can be shorter than the item list.
        /// An empty list yields an empty array.
        /// </summary>
        public TMonitorItem[] CollectItems()
        {
            List<TMonitorItem> lItems = new List<TMonitorItem>();

            TMonitorItem Item;

            foreach (TSysInfoItem t in FSysInfoItemsList)
            {
                Item = GetItemValue(t);
                if (Item != null) lItems.Add(Item);
            }

            return lItems.ToArray();
        }

        /// <summary>
        /// 取得物件值
        /// </summary>
        /// <param name="Item">物件資訊</param>
        private TMonitorItem GetItemValue(TSysInfoItem Item)
        {
            // Each item has its own counter, so rate counters keep their previous sample.
            if (!FCounters.TryGetValue(Item, out FProcessorUsage))
            {
                FProcessorUsage = new System.Diagnostics.PerformanceCounter();
                FCounters.Add(Item, FProcessorUsage);
            }
            FProcessorUsage.CategoryName = Item.CategoryName;
            FProcessorUsage.CounterName = Item.CounterName;
            FProcessorUsage.InstanceName = Item.InstanceName;

            TMonitorItem mrReturn = null;

            try
            {
                // The float is rounded to a whole number with banker's rounding: 12.5 becomes 12
                // and 13.5 becomes 14. The item is named by instance name only, such as "_Total".
                mrReturn = new TMonitorItem(FProcessorUsage.InstanceName, Decimal.Round(decimal.Parse(FProcessorUsage.NextValue().ToString()), 0, MidpointRounding.ToEven));
            }
            catch
            {
                // Any failure gives null, for example a category or instance that does not exist.
                // The item is then skipped for this tick only.
                return null;
            }

            return mrReturn;
        }
        #endregion method
       
    }

    /// <summary>
    /// 系統資訊的項目
    /// </summary>
    /// <remarks>
    /// 以 System.Diagnostics.PerformanceCounter 的結構為基礎
    /// </remarks>
    public class TSysInfoItem
    {
        /// <summary>
        /// 類別名稱
        /// </summary>
        private string FCategoryName;

        /// <summary>
        /// 計數器名稱
        /// </summary>
        private string FCounterName;

        /// <summary>
        /// 實體名稱
        /// </summary>
        private string FInstanceName;

        #region 建構子
        /// <summary>
        /// 建構子
        /// </summary>
        /// <param name="CategoryName">類別名稱，如： Processor</param>
        /// <param name="CounterName">計數器名稱，如： % Processor Time</param>
        /// <param name="InstanceName">實體名稱，如： _Total</param>
        public TSysInfoItem(string CategoryName, string CounterName, string InstanceName)
        {
            // Names are not checked here; a bad name only shows up when it is read.
            FCategoryName = CategoryName;
            FCounterName = CounterName;
            FInstanceName = InstanceName;
        }
        #endregion 建構子

        #region PROPERTY
        /// <summary>
        /// 類別名稱，如： Processor
        /// </summary>
        public string CategoryName
        {
            get
            {
                return FCategoryName;
            }
            set
            {
                FCategoryName = value;
            }
        }

        /// <summary>
        /// 計數器名稱，如： % Processor Time
        /// </summary>
        public string CounterName
        {
            get
            {
                return FCounterName;
            }
            set
            {
                FCounterName = value;
            }
        }

        /// <summary>
        /// 實體名稱，如： _Total
        /// </summary>
        public string InstanceName
        {
            get
            {
                return FInstanceName;
            }
            set
            {
                FInstanceName = value;
            }
        }
        #endregion PROPERTY

        #region Method

        /// <summary>
        /// 取得 CPU 的項目資訊在監視物件的格式
        /// </summary>
        public static TSysInfoItem GetProcessorCPU()
        {
            // Total CPU of the whole machine, across all processors.
            return new TSysInfoItem("Processor", "% Processor Time", "_Total");
        }

        /// <summary>
        ///  取得 行程 的項目資訊在監視物件的格式
        /// </summary>
        /// <param name="ProcessName">行程的名稱</param>
        /// <returns></returns>
        public static TSysInfoItem GetProcessCPU(string ProcessName)
        {
            // The process name is used as the instance name under the Process category.
            return new TSysInfoItem("Process", "% Processor Time", ProcessName);
        }

        #endregion Method
    }
}
