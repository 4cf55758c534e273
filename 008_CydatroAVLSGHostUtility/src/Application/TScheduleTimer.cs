/*
 * Raises the Run event at times chosen by an IScheduleRule, using a one-shot timer that is
 * re-armed after each firing. SetTimer asks the rule for the next run time and sets the interval
 * to the gap from now, capped at int.MaxValue ms. When the timer elapses, RunningCheck decides
 * whether it really is time; if not, the timer is simply re-armed. Enable reads true only while a
 * future run time exists and a Run subscriber is present at firing.
 */
using System;
using System.Timers;

namespace Cydatro.AVLS.GHost.Utility.Application
{
    /// <summary>
    /// 系統製程觸發
    /// </summary>
    public class TScheduleTimer
    {
        /// <summary>
        /// 啟動事件
        /// </summary>
        public event EventHandler Run;

        /// <summary>
        /// 是否已啟動
        /// </summary>
        public bool Enable
        {
            get
            {
                
                return FEnable;
            }
            set
            {
                // Enabling arms the timer only if the rule reports a future time; otherwise Enable
                // reads back false.
                if (value)//啟動
                {
                    SetTimer();                
                }
                else
                {
                    // Stop cancels any pending elapse. FEnable is cleared here because SetTimer is
                    // not involved.
                    FTime.Stop();
                    FEnable = false;
                }
             
            }
        }

        /// <summary>
        /// 取得或設定排程的規則
        /// </summary>
        public IScheduleRule ScheduleRule 
        {
            set 
            {

                // Takes effect at the next SetTimer call and does not change an interval that is
                // already armed.
                FScheduleRule = value;

            }
            get 
            {
                return FScheduleRule;
            }
        }
        
        #region private member

        /// <summary>
        /// 計時器
        /// </summary>
        private System.Timers.Timer FTime = new System.Timers.Timer();

        /// <summary>
        /// 是否已啟動
        /// </summary>
        private bool FEnable = false;

        /// <summary>
        /// 排程的規則
        /// </summary>
        private IScheduleRule FScheduleRule;

        #endregion private member

        /// <summary>
        /// 排程的規則介面
        /// </summary>
        public interface IScheduleRule
        {
            /// <summary>
            /// 取得下次執行排程的時間
            /// </summary>
            /// <returns></returns>
            DateTime GetRunTime();

            /// <summary>
            /// 是否已達到執行的時間
            /// </summary>
            /// <returns></returns>
            bool RunningCheck();
        }

        /// <summary>
        /// 建構式
        /// </summary>
        /// <param name="ScheduleRule">排程的規則</param>
        public TScheduleTimer(IScheduleRule ScheduleRule)
        {
            // One-shot, so each firing must re-arm through SetTimer, which recomputes the interval
            // from the rule.
            FTime.AutoReset = false;
            FTime.Elapsed += new ElapsedEventHandler(FTime_Elapsed);

            FScheduleRule = ScheduleRule;
        }

        /// <summary>
        /// 製程觸發/停止製程
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FTime_Elapsed(object sender, ElapsedEventArgs e)
        {

            // Handles an early wake-up, for example after a long gap was capped at int.MaxValue ms
            // (about 24.8 days). Re-arming then waits for the remaining time.
            if (!FScheduleRule.RunningCheck())
            {
                SetTimer();
                return;
            }


            if (Run != null)
            {
                // Run is raised on the timer's thread-pool thread, before the rule is asked for
                // the next run time.
                Run(this, new EventArgs());//引發啟動事件

                SetTimer();
            }
            else
            {
                // With no Run subscriber, the schedule stops and Enable becomes false instead of
                // the timer being re-armed.
                FEnable = false;
            }
        }

        #region method


        /// <summary>
        /// 設定開啟時間
        /// </summary>
        private void SetTimer()
        {
            DateTime mRunTime = FScheduleRule.GetRunTime();
            DateTime mNowTime = DateTime.Now;

            // A run time at or before now means no further run, so the timer stays stopped.
            if (mRunTime > mNowTime) //檢查是否合法
            {
                long tickdiff = mRunTime.Ticks - mNowTime.Ticks;

                TimeSpan TS = TimeSpan.FromTicks(tickdiff);

                // Example: a run time 90 s ahead gives 90000 ms. Anything beyond about 24.8 days
                // is clipped to int.MaxValue, and the elapsed check re-arms for the rest.
                FTime.Interval = Math.Min(TS.TotalMilliseconds, int.MaxValue);

                FTime.Start();//啟動

                FEnable = true;
            }
            else
            {
                FEnable = false;
            }
        }

        /// <summary>
        /// 關閉timer程序
        /// </summary>
        public void close()
        {
            // Detaches the handler and disposes the timer. FTime is left null, so this must be the
            // last call on the instance.
            FTime.Enabled = false;
            FTime.Elapsed -= new ElapsedEventHandler(FTime_Elapsed);
            FTime.Close();
            FTime.Dispose();
            FTime = null;
        }


        #endregion method
        
    }
}
