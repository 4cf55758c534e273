/*
 * Base for a timer-driven player of GPS points. Points are queued with AddAct, Start enables a
 * System.Timers.Timer, and each tick calls the subclass's DoWork, which works from ActList and the
 * current ActIndex. Any edit to the list resets the index to 0, and isLoop is only stored here for
 * subclasses to read.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.DeviceComm;

namespace Cydatro.AVLS.GHost.DeviceSimulate
{
    /// <summary>
    /// 设备活动调度器
    /// </summary>
    public abstract class TActMgr :ISwitch
    {
        public delegate void DeActEventHandler(object sender);
        protected bool FisLoop;
        protected int FActIndex;
        /// <summary>
        /// Elapsed fires on a thread-pool thread, so DoWork may run at the same time as AddAct or
        /// DelAct on the caller's thread; the interval defaults to 100 ms until ActInterval is set.
        /// </summary>
        protected System.Timers.Timer ActTimer = new System.Timers.Timer();
        protected List<TGPSData> ActList = new List<TGPSData>();

        public abstract event DeActEventHandler EvActChanged;

        protected abstract void DoWork(object sender, System.Timers.ElapsedEventArgs e);
     
        public bool isLoop
        {
            get { return FisLoop; }
            set { FisLoop = value; }
        }
        /// <summary>
        /// 活动间隔,单位毫秒
        /// </summary>
        public double ActInterval
        {            
            get
            {   return ActTimer.Interval; }
            set
            {
                ActTimer.Interval = value;
            }
        }
        public int count
        {
            get { return ActList.Count; }
        }
        public bool isRunning
        {
            get { return ActTimer.Enabled; }
        }

        public int ActIndex
        {
            get { return FActIndex; }
            set
            {
                // Values outside -1 to Count-1 are ignored without error; with 3 points, setting 3
                // is rejected and the index keeps its old value.
                if (value >= -1 && value < ActList.Count)
                    FActIndex = value;
            }
        }

        public TActMgr()
        {
            ActTimer.Enabled = false;        
            FisLoop = false;    
            ActTimer.Elapsed += DoWork;
        }

        public void AddAct(TGPSData GPSData)
        {
            ActList.Add(GPSData);
            // Any change to the list restarts from the first point.
            FActIndex = 0;
        }

        public void DelAct(TGPSData GPSData)
        {
            ActList.Remove(GPSData);
            FActIndex = 0;
        }
        public void ClearAll()
        {
            ActList.Clear();
            FActIndex = 0;
        }

        public bool Start()
        {
            ActTimer.Enabled = true;
            return true;
        }
        public void Stop()
        {
            ActTimer.Enabled = false;
        }
    }

}
