/*
 * Base for firmware update tasks. Firmware lines are first loaded into FFirmwareData from a file
 * or a string array, and enabling the task runs the subclass's Send to start the transfer.
 * FReadInx counts lines already handled and, together with the list size, gives CurrentDataLength
 * and TotalDataLength for reports. Stop shuts the one-shot timer, clears the data, marks the task
 * TaskError and raises EvTimeOut.
 */
using System;
using System.Collections.Generic;
using System.Timers;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceTask
{
    public abstract class TTask_FirmwareUpdate : TTask
    {
        protected List<string> FFirmwareData = new List<string>();

        //<summary>
        //正在處理幾筆Data
        //</summary>
        protected int FReadInx = 0;

        /// <summary>
        /// 30000 ms, used both as Ftimer's Interval and as the starting TimeOut value.
        /// </summary>
        protected const int CTimeout = 30000; //限制於30秒

        protected int FTimeOut = CTimeout; //限制於30秒

        protected System.Timers.Timer Ftimer;

        protected ETaskWorkStatus FWorkStatus = ETaskWorkStatus.idle;

        protected DateTime FSendTime = new DateTime();

        public event TTask.DeTaskEventHandler EvTimeOut;


        public TTask_FirmwareUpdate()
        {
            FTaskType = ETaskType.UpdateFirmware;
            Ftimer = new System.Timers.Timer();
            Ftimer.Interval = CTimeout;
            // With AutoReset false, the timer fires only once after it is started.
            Ftimer.AutoReset = false;
        }

        public int TimeOut
        {
            get
            {
                return FTimeOut;
            }
            set
            {
                FTimeOut = value;
            }
        }

        /// <summary>
        /// FirmwareData.Count
        /// </summary>
        public int TotalDataLength { get { return FFirmwareData.Count; } }

        /// <summary>
        /// Lines from file already sent 
        /// </summary> 
        public int CurrentDataLength { get { return FReadInx; } }


        /// <summary>
        /// 如果False 表示路徑有誤
        /// 程序開始執行要先讀韌體檔，讀完放在變數中
        /// </summary>
        /// <param name="path"></param>
        protected bool LoadFile(string path)
        {
            // Returns false only when the file is missing. Lines are trimmed, blank ones are
            // skipped, and the rest are appended after any data already loaded. For example, lines
            // " AB ", "" and "CD" add "AB" and "CD", making TotalDataLength 2.
            if (File.Exists(path))
            {
                string line = "";
                StreamReader Reader = File.OpenText(path);
                while (Reader.EndOfStream == false)
                {
                    line = "";
                    line = Reader.ReadLine();
                    line = line.Trim();
                    if (line != "")
                        FFirmwareData.Add(line);
                }
                Reader.Close();
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// 程序開始執行要先讀韌體檔，讀完放在變數中
        /// </summary>
        /// <param name="SourceData"></param>
        protected bool LoadFile(string[] SourceData)
        {
            // Unlike the file overload, entries are added untrimmed and blank ones are kept. A
            // null array throws inside the try, so the method returns false.
            try
            {
                //載入韌體資料
                foreach (var line in SourceData)
                {
                    FFirmwareData.Add(line);
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Matches the ElapsedEventHandler signature, so it can be attached to a timer; any elapse
        /// then stops the task.
        /// </summary>
        public void TimeInterval(Object sender, ElapsedEventArgs e)
        {
            Stop();
        }

        /// <summary>
        /// After Stop, Ftimer is null, so a second call to Stop skips the timer. The
        /// task is marked TaskError even when it is stopped from outside, and EvTimeOut is raised
        /// either way.
        /// </summary>
        public override void Stop()
        {
            FEnable = false;
            if (Ftimer != null)
            {
                Ftimer.Enabled = false;
                Ftimer.Close();
                Ftimer = null;
            }

            // Clearing the list makes TotalDataLength 0 after a stop.
            FFirmwareData.Clear();
            //設定任務為停止
            FTaskStatus = ETaskStatus.TaskError;
            //回拋任務中斷
            if (EvTimeOut != null)
                EvTimeOut(this);
        }

        /// <summary>
        /// Runs the base update first and then calls Send to begin the firmware download.
        /// </summary>
        protected override void SetEnable(bool status)
        {
            base.SetEnable(status);
            //開始啟動下載韌體流程
            Send();
        }

        protected abstract void Send();
    }
}
