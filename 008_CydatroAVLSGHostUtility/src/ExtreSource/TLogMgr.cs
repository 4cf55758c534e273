/*
 * Buffers log records in memory and appends them to text files whose names follow an ESaveRule or
 * a callback. AddLog filters by Enable and an optional level callback, stores the record under a
 * lock, and calls SaveToDisk once NumOfSave records are buffered. A repeating timer and the
 * finalizer also call SaveToDisk while Enable is true. SaveToDisk resolves each record's file with
 * GetFileName, formats it with the layout callback or layOutString, and clears the buffer after a
 * full pass. AddLogEventHandler subscribers get each record on a new thread.
 */
using System;
using System.IO;
using System.Text;
using System.Timers;
using System.Threading;
using System.Collections.Generic;

namespace Cydatro.AVLS.GHost.Utility.ExtreSource
{
    /// <summary>
    /// 記錄資料方式
    /// 以字串方式記錄
    /// </summary>
    public class TLogMgr
    {
        /// <summary>
        /// 檔案存檔方式規則
        /// </summary>
        public enum ESaveRule
        {
            /// <summary>
            /// 依照順序記錄
            /// </summary>
            sequential = 0,
            /// <summary>
            /// 每天記錄一次
            /// </summary>
            perDay = 1,
            /// <summary>
            /// 每週記錄一次
            /// </summary>
            perWeek = 2,
            /// <summary>
            /// 每月記錄一次
            /// </summary>
            perMonth = 3,
            /// <summary>
            /// 使用者客製化
            /// </summary>
            Customer = 4,
        }
        /// <summary>
        /// 紀錄資訊的資料結構
        /// </summary>
        public struct SLogRecord
        {
            /// <summary>
            /// 記錄的時間
            /// </summary>
            public DateTime time;
            /// <summary>
            /// 記錄的字串
            /// </summary>
            public string msg;
            /// <summary>
            /// 使用者所設定的參數
            /// </summary>
            public object parameter;
            /// <summary>
            /// LOG的格式化
            /// </summary>
            /// <returns></returns>
            public string layOutString()
            {
                StringBuilder stb = new StringBuilder();
                // In a custom format the '/' is replaced by the current culture's date separator,
                // so the separator can differ between machines. The time is written to whole
                // seconds.
                stb.Append(time.ToString("yyyy/MM/dd HH:mm:ss"));
                stb.Append(" ");
                stb.Append(msg);
                return stb.ToString();
            }
        }
        /// <summary>
        /// 儲存檔案檔名比對時的回呼函式
        /// </summary>
        public interface ISaveRule
        {
            /// <summary>
            /// 檔案名稱取得
            /// </summary>
            /// <param name="Path"></param>
            /// <param name="Time"></param>
            /// <param name="Parameter"></param>
            /// <returns></returns>
            string GetFileName(String Path, DateTime Time, Object Parameter);
        }
        /// <summary>
        /// Record資訊的格式化
        /// </summary>
        public interface IMsgLayOut
        {
            /// <summary>
            /// 進行Record資訊的格式化
            /// </summary>
            /// <param name="Record"></param>
            /// <returns></returns>
            String StrLayOut(TLogMgr.SLogRecord Record);
        }
        /// <summary>
        /// 檔案記錄後的觸發事件
        /// </summary>
        /// <param name="Sender">TLogMgr</param>
        /// <param name="Path">檔案路徑</param>
        public delegate void LogFileEventHandler(TLogMgr Sender, String Path);
        /// <summary>
        /// 記錄事件發生後的觸發事件
        /// </summary>
        /// <param name="Record"></param>
        public delegate void LogEventHandler(SLogRecord Record);
        /// <summary>
        /// 檔案記錄後的觸發事件 實作地方
        /// </summary>
        public event LogFileEventHandler EvLogCreate;
        /// <summary>
        /// 記錄發生後的事件實作地方
        /// </summary>
        public event LogEventHandler AddLogEventHandler;
        /// <summary>
        /// LOG的Level的比較
        /// </summary>
        public interface ILogLevel
        {
            /// <summary>
            /// 對LOG的Level進行比較
            /// </summary>
            /// <param name="Sender"></param>
            /// <param name="Parameter"></param>
            /// <returns></returns>
            bool CompareLevel(Object Sender, Object Parameter);
        }
        int FLogLevel = 0;
        /// <summary>
        /// 存檔時檔名的回呼函式
        /// </summary>
        protected ISaveRule FCustomerRule = null;
        /// <summary>
        /// Record資訊的格式化
        /// </summary>
        protected IMsgLayOut FMsgLayOut = null;
        /// <summary>
        /// LOG的Level的比較
        /// </summary>
        protected ILogLevel FLevelCompare = null;

        /// <summary>
        /// When true, SaveToDisk creates the target file's directory before opening the file.
        /// </summary>
        bool FAutoCreateDirectory = true;
        /// <summary>
        /// 自動新增資料夾
        /// </summary>
        public bool AutoCreateDirectory 
        {
            get { return FAutoCreateDirectory; }
            set { FAutoCreateDirectory = value; }
        }

        /// <summary>
        /// When false, SaveToDisk returns false at once and leaves the buffer as it is.
        /// </summary>
        bool FWriteToDisk = true;
        /// <summary>
        /// 是否要儲存到硬碟
        /// </summary>
        public bool WriteToDisk 
        {
            get { return FWriteToDisk; }
            set { FWriteToDisk = value; }
        }

        /// <summary>
        /// 記錄的LogLevel
        /// </summary>
        public int LogLevel 
        { 
            get                   { return FLogLevel;    }
            set                   { FLogLevel = value;   }
        }
        /// <summary>
        /// 路徑
        /// </summary>
        protected string FPath;
        /// <summary>
        /// 檔名
        /// </summary>
        protected string FFileName;
        /// <summary>
        /// 檔名
        /// </summary>
        public string Filename
        {
            get { return FFileName; }
            set { FFileName = value; }
        }
        /// <summary>
        /// 記錄檔路徑
        /// </summary>
        public string WorkingPath
        {
            get { return FPath; }
        }
        /// <summary>
        /// 此LOG是否啟動
        /// </summary>
        protected bool FEnable;
        /// <summary>
        /// 啟動或停止此LOG
        /// </summary>
        public bool Enable
        {
            get { return FEnable; }
            set
            {
                FEnable = value;
                // Enabling also starts the auto-save timer and disabling stops it. The constructor
                // sets FEnable without touching the timer, so only this setter or AutoSave starts
                // it.
                FLogTimer.Enabled = value;
            }
        }
        /// <summary>
        /// Elapsed is raised on a thread-pool thread, so AutoSave_Timer runs concurrently with
        /// AddLog; both go through the lock on Fstorage. Until AutoSaveInterval is set, the timer
        /// keeps its default interval of 100 ms.
        /// </summary>
        System.Timers.Timer FLogTimer = new System.Timers.Timer();

        /// <summary>
        /// 每幾筆資料進行讀取
        /// zerp為永不清除
        /// </summary>
        protected int FNumOfSave;
        /// <summary>
        /// 每幾筆資料進行讀取
        /// zerp為永不清除
        /// </summary>
        public int NumOfSave 
        {
            get { return FNumOfSave; }
            set { FNumOfSave = value; }
        }

        /// <summary>
        /// 存檔的模式
        /// </summary>
        protected ESaveRule FSaveRule;
        /// <summary>
        /// 存檔的模式
        /// </summary>
        public ESaveRule SaveRule 
        {
            get { return FSaveRule; }
            set { FSaveRule = value; }
        }

        /// <summary>
        /// 自動緩存資料超時設定
        /// </summary>
        public bool AutoSave
        {
            get
            {
                return FLogTimer.Enabled;
            }
            set
            {
                FLogTimer.Enabled = value;
            }
            }
        /// <summary>
        /// 自動緩存資料超時時間
        /// </summary>
        public double AutoSaveInterval
        {
            get
            {
                return FLogTimer.Interval;
            }
            set
            {
                // Intervals below 100 ms are raised to 100; e.g. setting 20 stores 100, while 5000
                // is kept.
                if (value < 100)
                    FLogTimer.Interval = 100;
                else
                    FLogTimer.Interval = value;
            }
        }

        /// <summary>
        /// 建構函式
        /// </summary>
        /// <param name="Path">檔案路徑</param>
        /// <param name="FileName">檔名的路徑</param>
        /// <param name="Enable">是否啟動此記錄</param>
        /// <param name="mode">儲存記錄的方式 預設為讀取一次存一個檔案</param>
        /// <param name="NumOfSave">儲存的資料筆數,當值為零，則自動不進行儲存動作</param>
        public TLogMgr(String Path, String FileName, Boolean Enable, ESaveRule mode, int NumOfSave)
        {
            FPath = Path;
            FFileName = FileName;
            FEnable = Enable;
            FNumOfSave = NumOfSave;
            FSaveRule = mode;

            // The handler is attached once here, and AutoReset makes the timer fire repeatedly.
            // The timer stays off until Enable or AutoSave is set to true.
            FLogTimer.Elapsed += new ElapsedEventHandler(AutoSave_Timer);

            FLogTimer.Enabled = false;
            FLogTimer.AutoReset = true;
        }
        /// <summary>
        /// 建構函式
        /// 為使用預設值的建構
        /// </summary>
        /// <param name="Path">路徑</param>
        /// <param name="FileName">檔名</param>
        /// <param name="Enable">是否啟動檔案記錄</param>
        public TLogMgr(String Path, String FileName, Boolean Enable)
            : this(Path, FileName, Enable, ESaveRule.sequential, 1)
        {
        }
        /// <summary>
        /// 建構函式
        /// 為使用預設值的建構
        /// </summary>
        /// <param name="Path">路徑</param>
        /// <param name="FileName">檔名</param>
        public TLogMgr(String Path, String FileName)
            : this(Path, FileName, false, ESaveRule.sequential, 1)
        {
        }

        /// <summary>
        /// 解構函式
        /// </summary>
        ~TLogMgr ()
        {
            // Flushes whatever is still buffered when the object is finalized, if logging is
            // enabled. This runs on the finalizer thread at an unpredictable time, so callers that
            // need the records written should call SaveToDisk themselves.
            if (this.Enable)
            {
                this.SaveToDisk();
            }
        }
        /// <summary>
        /// 設定自訂檔名函式的回呼
        /// </summary>
        /// <param name="CustomRule"></param>
        public void SetCustomSaveRule(ISaveRule CustomRule)
        {
            // Consulted only when SaveRule is Customer. With no rule set, that mode yields empty
            // names and records are not written.
            FCustomerRule = CustomRule;
        }
        /// <summary>
        /// 設定記錄格式化的回呼函式
        /// </summary>
        /// <param name="MsgLayOut"></param>
        public void SetMsgLayOut(IMsgLayOut MsgLayOut)
        {
            // When set, this replaces layOutString for every record that SaveToDisk writes.
            FMsgLayOut = MsgLayOut;
        }
        /// <summary>
        /// 設定記錄類別的回呼函式
        /// </summary>
        /// <param name="LogLevel"></param>
        public void SetLogLevel(ILogLevel LogLevel)
        {
            FLevelCompare = LogLevel;
        }
        /// <summary>
        /// TIMER觸發事件
        /// </summary>
        /// <param name="source"></param>
        /// <param name="e"></param>
        private void AutoSave_Timer(object source, System.Timers.ElapsedEventArgs e)
        {
            // Saves only while Enable is true, so buffered records wait if logging is turned off
            // between ticks.
            if (this.Enable)
            {
                this.SaveToDisk();
            }
        }

        /// <summary>
        /// 記錄的資料容器
        /// </summary>
        protected List<SLogRecord> Fstorage = new List<SLogRecord>();

        #region 使用者的調用函數

        /// <summary>
        /// 記錄事件發生事件
        /// 但事件並不一定要被記錄
        /// </summary>
        /// <param name="msg"></param>
        public void AddEvent(string msg)
        {
            this.AddEvent(msg, null);
        }
        /// <summary>
        /// 記錄事件發生事件(參數版本)
        /// 但事件並不一定要被記錄
        /// </summary>
        /// <param name="msg"></param>
        /// <param name="parameter"></param>
        public void AddEvent(string msg, Object parameter)
        {
            // The record is built only to pass it to AddLogEventHandler. It is never buffered or
            // written, and neither Enable nor the level callback is checked.
            SLogRecord record = new SLogRecord();

            record.msg = msg;
            record.time = DateTime.Now;
            record.parameter = parameter;

            if (this.AddLogEventHandler != null)
            {
                // Each notification gets its own new thread, so handlers run asynchronously and
                // may see records out of order.
                Thread th = new Thread(RaiseEvent);
                th.Start(record);
            }
        }
        /// <summary>
        /// 記錄一筆資料
        /// </summary>
        /// <param name="msg"></param>
        public void AddLog(String msg)
        {
            this.AddLog(msg, null);
        }

        /// <summary>
        /// 記錄一筆資料(參數版)
        /// </summary>
        /// <param name="msg"></param>
        /// <param name="parameter"></param>
        /// <returns></returns>
        public Boolean AddLog(String msg, Object parameter)
        {
            // The result is true only when this call triggered a save that succeeded. It is false
            // when logging is disabled, the level check rejects the record, the buffer has not
            // reached NumOfSave, or the save fails.
            Boolean bResult = false;
            //判斷Enable
            if (this.Enable == false)
                return false;

            //判斷LogLevel的類別
            if (FLevelCompare != null)
            {
                // The callback receives this manager as Sender and the caller's parameter.
                // Returning false drops the record before it is buffered or announced.
                if (!FLevelCompare.CompareLevel(this, parameter))
                    return false;
            }

            // Adding the record, checking the size and any save happen under one lock. SaveToDisk
            // takes the lock on Fstorage again, which the same thread may do because Monitor locks
            // are re-entrant.
            lock (Fstorage)
            {
                SLogRecord record = new SLogRecord();

                record.msg = msg;
                record.time = DateTime.Now;
                record.parameter = parameter;

                Fstorage.Add(record);

                // A NumOfSave of zero or below never saves from here, which leaves writing to the
                // timer, the finalizer or an explicit SaveToDisk call. E.g. with NumOfSave 10 the
                // tenth buffered record triggers the save and the buffer is emptied; the default
                // of 1 writes every record at once.
                if (FNumOfSave > 0)
                {
                    if (Fstorage.Count >= FNumOfSave)
                        bResult = this.SaveToDisk();
                }

                if (this.AddLogEventHandler != null)
                {
                    Thread th = new Thread(RaiseEvent);
                    th.Start(record);
                }
            }
            return bResult;
        }

        #endregion

        private void RaiseEvent(Object aobj)
        {
            // The handler is checked again on the worker thread because subscribers may have been
            // removed after the thread was started.
            SLogRecord record = (SLogRecord)aobj;
            if (AddLogEventHandler != null)
                this.AddLogEventHandler(record);
        }


        #region storage的一些操作

        /// <summary>
        /// 進行儲存動作
        /// </summary>
        /// <returns></returns>
        public bool SaveToDisk()
        {
            String result;
            StreamWriter sw;
            String CurrentFileName;
            String layOut;

            if (this.FWriteToDisk == false)
                return false;

            lock (Fstorage)
            {
                CurrentFileName = null;
                try
                {
                    result = "";
                    sw = null;
                    // Records are visited in insertion order, and one writer stays open while
                    // consecutive records resolve to the same name. A change of name closes that
                    // writer and opens the new file. E.g. perDay records from two days that are
                    // not interleaved open two files, each once.
                    foreach (SLogRecord record in Fstorage)
                    {
                        CurrentFileName = GetFileName(record.time, record.parameter);
                        // An empty name, as the Customer rule gives without a callback, skips the
                        // record; the Clear after the loop still discards it.
                        if (CurrentFileName == "")
                            continue;
                        //是否自動建立資料夾
                        if (FAutoCreateDirectory)
                        {
                            String dir = Path.GetDirectoryName(CurrentFileName);
                            if (!Directory.Exists(dir))
                                Directory.CreateDirectory(dir);
                        }
                        //判斷字串
                        if (CurrentFileName != result)
                        {
                            if (sw != null)
                            {
                                sw.Close();
                            }
                            //添加一筆紀錄
                            if (EvLogCreate != null)
                            {
                                // EvLogCreate fires only for a file that does not exist yet,
                                // checked before the StreamWriter creates it. Exceptions from
                                // handlers are swallowed so they cannot stop the save.
                                if (!File.Exists(CurrentFileName))
                                {
                                    try
                                    {
                                        this.EvLogCreate(this, CurrentFileName);
                                    }
                                    catch { }
                                }
                            }
                            // The true argument appends to an existing file and creates the file
                            // when it is missing.
                            sw = new StreamWriter(CurrentFileName, true);
                            result = CurrentFileName;
                        }

                        if (FMsgLayOut != null)
                            layOut = FMsgLayOut.StrLayOut(record);
                        else
                            layOut = record.layOutString();
                        sw.WriteLine(layOut);
                    }
                    if (sw != null)
                    {
                        sw.Close();
                    }
                    // The buffer is emptied only after every record is written; an exception
                    // anywhere returns false with the buffer left as it was.
                    Fstorage.Clear();
                }
                catch
                {
                    return false;
                }
            }
            return true;
        }

        private string GetFileName(DateTime time, Object Parameter)
        {
            string result = "";

            // Names are FPath, a backslash and a file part. The date-based rules keep only the
            // base name of FFileName and append a date and ".txt"; e.g. "gps.log" under perDay
            // becomes gps, then an eight-digit yyyyMMdd date, then ".txt".
            switch (FSaveRule)
            {
                case ESaveRule.sequential:
                    // In sequential mode a set FFileName is used as is, extension included, so
                    // every record goes to one file. Without a FFileName the file changes per day,
                    // as in perDay.
                    if (!String.IsNullOrEmpty(FFileName))
                        result = FPath + "\\" + FFileName;
                    else
                        result = FPath + "\\" + time.ToString("yyyyMMdd") + ".txt";
                    break;
                case ESaveRule.perDay:
                    if (!String.IsNullOrEmpty(FFileName))
                        result = FPath + "\\" + Path.GetFileNameWithoutExtension(FFileName) + time.ToString("yyyyMMdd") + ".txt";
                    else
                        result = FPath + "\\" + time.ToString("yyyyMMdd") + ".txt";
                    break;
                case ESaveRule.perWeek:
                    // The time is cut to midnight, then moved forward 7 minus DayOfWeek days, with
                    // Sunday as 0. A Wednesday moves 4 days and a Saturday 1 to the next Sunday,
                    // and a Sunday moves a full 7, so Sunday through Saturday share the file named
                    // after the following Sunday.
                    DateTime weekEnd = new DateTime(time.Year, time.Month, time.Day);
                    int dayOfWeek = (int)weekEnd.DayOfWeek;
                    weekEnd = weekEnd.AddDays(7 - dayOfWeek);
                    if (!String.IsNullOrEmpty(FFileName))
                        result = FPath + "\\" + Path.GetFileNameWithoutExtension(FFileName) + weekEnd.ToString("yyyyMMdd") + ".txt";
                    else
                        result = FPath + "\\" + weekEnd.ToString("yyyyMMdd") + ".txt";
                    break;
                case ESaveRule.perMonth:
                    // Month files use a six-digit yyyyMM stamp, so all records of one calendar
                    // month share a file.
                    if (!String.IsNullOrEmpty(FFileName))
                        result = FPath + "\\" + Path.GetFileNameWithoutExtension(FFileName) + time.ToString("yyyyMM") + ".txt";
                    else
                        result = FPath + "\\" + time.ToString("yyyyMM") + ".txt";
                    break;
                case ESaveRule.Customer:

                    if (FCustomerRule != null)
                    {
                        // The callback receives FPath and returns the full path; nothing is added
                        // to its result here.
                        result = FCustomerRule.GetFileName(FPath, time, Parameter);
                    }
                    else
                        result = "";

                    break;
                // An ESaveRule value outside the defined ones yields an empty name, so SaveToDisk
                // skips the record.
                default:
                    break;
            }

            return result;
        }
        #endregion
    }
}
