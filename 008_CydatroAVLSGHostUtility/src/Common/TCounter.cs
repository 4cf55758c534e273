/*
 * Counts units that arrive within each timer interval and raises EvAnnounceOut with the total when
 * it reaches the threshold given to the constructor. Callers feed units through add. The one-shot
 * timer's handler checks the total, clears it and starts the timer again, so checks repeat until
 * Enable is set to false.
 */
using System;
using System.Timers;

namespace Cydatro.AVLS.GHost.Utility.Common
{
    public class TCounter
    {
        public delegate void CounterEventHandler(ulong num);
        /// <summary>
        /// 超時事件
        /// </summary>
        public event CounterEventHandler EvAnnounceOut;
        /// <summary>
        /// 啟動
        /// </summary>
        public Boolean Enable
        {
            get
            {
                return FCounterTimer.Enabled;
            }
            set
            {
                if (value)
                    FCounterTimer.Start();
                else
                    FCounterTimer.Stop();
                ResetNum();
            }
        }
        private Timer FCounterTimer = new Timer();
        private UInt64 FCountNumber = 0;
        private UInt64 FNowNumber = 0;

        /// <summary>
        /// time is the interval in milliseconds, as System.Timers.Timer reads it; num is the
        /// threshold the total must reach.
        /// </summary>
        public TCounter(Double time, UInt64 num)
        {
            FCounterTimer.Interval = time;
            FCountNumber = num;
            FCounterTimer.AutoReset = false;
            FCounterTimer.Elapsed += new ElapsedEventHandler(FCounterTimer_Elapsed);
            FCounterTimer.Stop();
        }
        /// <summary>
        /// 增加數量
        /// </summary>
        /// <param name="num"></param>
        public void add(UInt64 num)
        {
            try
            {
                FNowNumber += num;
            }
            catch
            {
                FNowNumber = UInt64.MaxValue;
            }
        }
        private void FCounterTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            FCounterTimer.Stop();
            // Example: with a threshold of 10, adds of 4 and 7 in one interval give 11, so the
            // event receives 11; a total of 9 raises nothing but is still cleared.
            if (FNowNumber >= FCountNumber)
            {
                if (EvAnnounceOut != null)
                    EvAnnounceOut(FNowNumber);
            }
            ResetNum();
            FCounterTimer.Start();
        }
        public void ResetNum()
        {
            FNowNumber = 0;
        }
    }
}
