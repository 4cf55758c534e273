/*
 * Base for device communication servers. It owns a connection center and turns that center's add
 * and remove events into unit-ID events for callers. When a network connection is removed, it
 * stops and deletes that unit's task. Subclasses supply the parser, transport, task center and the
 * abstract send, receive and task methods, and pass results on through SendReceiveEvent and
 * TaskReportEvent. A timer started in the constructor samples processor load every 10 seconds,
 * CollectItems reports the package count since its last call, and OnCommError logs transport
 * errors and drops the failing network connection.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceTask;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.Common;
using Cydatro.AVLS.GHost.Utility.Application;
using Cydatro.AVLS.GHost.Utility.Common;
using System.Net;
using System.Threading;
using System.Timers;
using Cydatro.AVLS.GHost.DeviceSimulate;

namespace Cydatro.AVLS.GHost.DeviceComm
{
    public abstract class TDeviceComm : IDeviceInterface, ISwitch, IMonitorObj
    {
        protected EDeviceType FDeviceType;
        /// <summary>
        /// The parser, transport, task center and support info are not created here, so a subclass
        /// must assign each one before the members that use it run. For example, SetTextEncoding
        /// needs FMsgParser.
        /// </summary>
        protected TMsgParse FMsgParser;
        protected TCommBaseServer FCommBase;
        protected TConnectionCenter FConnectionCenter;
        protected TSupportInfo FSupportInfo;
        /// <summary>
        /// While this is null, removing a connection skips the task cancellation step.
        /// </summary>
        protected TTaskCenter FTaskCenter;
        /// <summary>
        /// Set through LogSet. While it is null, OnCommError logs nothing and also removes no
        /// connection.
        /// </summary>
        protected TLogMgr FDeviceCommLog;

        /// <summary>
        /// CollectItems reports this counter and then resets it to zero, so each report covers only
        /// the span since the previous call.
        /// </summary>
        protected int FDevicePackageInputCount = 0;
        /// <summary>
        /// Written from the sampling timer's thread every 10 seconds; it stays 0 until the first
        /// sample arrives.
        /// </summary>
        protected int FSystemCPU;

        private TSysInfo FSysInfo = new TSysInfo();
        /// <summary>
        /// This timer is private and is started in the constructor, and nothing here stops it, so
        /// sampling runs apart from Start and Stop.
        /// </summary>
        private System.Timers.Timer FSysInfoTimer = new System.Timers.Timer(10000);

        /// <summary>
        /// Begins as Close; subclasses change it and DeviceCommState exposes it.
        /// </summary>
        protected EDeviceCommState FDeviceCommState = EDeviceCommState.Close;

        //*************************************
        //Rx Resource
        //*************************************
        protected TCounter FCounter = new TCounter(30 * 60 * 1000, 0);


        /// <summary>
        /// Stays none until a subclass sets its transport type.
        /// </summary>
        protected EConnectionType FConnectionType = EConnectionType.none;

        /// <summary>
        /// Subclasses turn raw bytes from a connection into messages here; SendReceiveEvent is the
        /// hook that hands the results to ReceiveMsgHandler subscribers.
        /// </summary>
        protected abstract void ReceiveMsg(byte[] msg, TConnection Connection);

        public abstract bool SendMsg(TBaseMsg msg, TDeviceNode node);

        public abstract uint AddTask(TDeviceNode node, ETaskType type, TaskArg arg);

        public abstract bool RemoveTask(uint TaskID);

        public abstract void HostSet(THostSetting HostSetting);

        public abstract bool Start();

        public abstract void Stop();

        public abstract void SetRFIDDecorder(ERFIDDecorder RFIDDecorder);

        /// <summary>
        /// Looks up the code page by name. Any failure, such as an unknown or null name, falls back
        /// to Encoding.Default instead of throwing. FMsgParser must already be assigned.
        /// </summary>
        public virtual void SetTextEncoding(string CodeName)
        {
            Encoding encode;
            try
            {
                encode = Encoding.GetEncoding(CodeName);
            }
            catch
            {
                encode = Encoding.Default;
            }
            FMsgParser.SetTextEncoding(encode);
        }

        /// <summary>
        /// Maps transport types one to one by name; for example, tcp gives EMsgConnectionType.tcp.
        /// The value none and any unlisted value give EMsgConnectionType.none.
        /// </summary>
        public static EMsgConnectionType GetMsgConnectionType(EConnectionType ConnectionType)
        {
            switch (ConnectionType)
            {
                case EConnectionType.console:
                    return EMsgConnectionType.console;
                case EConnectionType.sms:
                    return EMsgConnectionType.sms;
                case EConnectionType.tcp:
                    return EMsgConnectionType.tcp;
                case EConnectionType.udp:
                    return EMsgConnectionType.udp;
                default:
                    return EMsgConnectionType.none;
            }
        }


        #region event

        public delegate void ReceiveMsgEventHandler(TBaseMsg msg, TDeviceNode node);

        /// <summary>
        /// Raised through SendReceiveEvent with each parsed message and its device node.
        /// </summary>
        public event ReceiveMsgEventHandler ReceiveMsgHandler;

        public event TTaskCenter.HTaskReportHandler TaskReportHandler;

        /// <summary>
        /// TaskStatus carries the ETaskStatus value cast to int; for example, Finish arrives as 3.
        /// </summary>
        public delegate void DeTaskEventhandler(uint TaskID, TDeviceNode node, int TaskStatus);

        public event DeTaskEventhandler OnTaskAdd;

        public event DeTaskEventhandler OnTaskRemove;

        /// <summary>
        /// Carries the unit ID of a tcp or udp connection; other connection types never raise these
        /// events.
        /// </summary>
        public delegate void ConnectionEventHandler(TObjectUnit ModemID);

        public event ConnectionEventHandler NewConnection;

        public event ConnectionEventHandler RemoveConnection;

        #endregion


        /// <summary>
        /// Creates the connection center and subscribes to its add and remove events, with
        /// KeepConnection set true. It then registers the processor-load item and starts the
        /// sampling timer.
        /// </summary>
        public TDeviceComm()
        {
            FConnectionCenter = new TConnectionCenter();
            FConnectionCenter.NewConnection += new TConnectionCenter.ConnectionEventHandler(FConnectionCenter_NewConnection);
            FConnectionCenter.RemoveConnection += new TConnectionCenter.ConnectionEventHandler(FConnectionCenter_RemoveConnection);

            FConnectionCenter.KeepConnection = true;

            //Monitor CPU
            FSysInfo.AddItem(TSysInfoItem.GetProcessorCPU());

            FSysInfoTimer.AutoReset = true;
            FSysInfoTimer.Elapsed += new ElapsedEventHandler(FSysInfoTimer_Elapsed);
            FSysInfoTimer.Start();
        }

        /// <summary>
        /// Runs on a thread-pool thread every 10 seconds. Only the first collected item, the
        /// processor load registered in the constructor, is read, and an empty result leaves
        /// FSystemCPU unchanged.
        /// </summary>
        void FSysInfoTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            TMonitorItem[] TMI = FSysInfo.CollectItems();
            if (TMI.Length > 0)
            {
                FSystemCPU = Convert.ToInt32(TMI[0].Value);
            }
        }

        #region Task Event

        /// <summary>
        /// Subclasses attach these handlers to their task center. They forward the task's ID, node
        /// and status as an int, and do nothing when no one subscribes.
        /// </summary>
        protected void FTaskCenter_OnTaskRemove(TTask Task)
        {
            if (OnTaskRemove != null)
                OnTaskRemove(Task.TaskID, Task.node, (int)Task.TaskStatus);
        }

        protected void FTaskCenter_OnTaskAdd(TTask Task)
        {
            if (OnTaskAdd != null)
                OnTaskAdd(Task.TaskID, Task.node, (int)Task.TaskStatus);
        }

        #endregion

        #region Connect Event
        /// <summary>
        /// Everything below, task cancellation included, runs only when a RemoveConnection handler
        /// is attached. Null and non-network connections are ignored.
        /// </summary>
        private void FConnectionCenter_RemoveConnection(TConnection conn)
        {
            if (RemoveConnection != null)
            {
                if (conn != null)
                {
                    if (conn.ConnectType == EConnectionType.udp || conn.ConnectType == EConnectionType.tcp)
                    {
                        RemoveConnection((conn as TConnection_NetWork).UnitID);

                        // A new GPRS node built from the unit ID serves as the key for finding
                        // that unit's running task.
                        TDeviceNode node = new TDeviceNode_GPRS((conn as TConnection_NetWork).UnitID, FDeviceType);
                        //取消連線中的task
                        if (FTaskCenter != null)
                        {
                            TTask task = FTaskCenter.findTask(node);
                            if (task != null)
                            {
                                // The task is stopped first and then removed from the task
                                // center's list. Because findTask returns a single task, at most
                                // one task is cancelled per removal.
                                task.Stop();
                                FTaskCenter.DelFTaskList(task);
                            }
                        }                        
                    }
                }
            }
        }

        /// <summary>
        /// Only tcp and udp connections are reported, and they are reported by unit ID.
        /// </summary>
        private void FConnectionCenter_NewConnection(TConnection conn)
        {
            if (NewConnection != null)
            {
                if (conn.ConnectType == EConnectionType.udp || conn.ConnectType == EConnectionType.tcp)
                {
                    NewConnection((conn as TConnection_NetWork).UnitID);
                }
            }
        }
        #endregion

        public EDeviceType DeviceType { get { return FDeviceType; } }

        public TSupportInfo SupportInfo { get { return FSupportInfo; } }


        /// <summary>
        /// Passes a received message to ReceiveMsgHandler subscribers on the calling thread; with
        /// none attached, it does nothing.
        /// </summary>
        protected void SendReceiveEvent(TBaseMsg msg, TDeviceNode node)
        {
            SSendOutData SRec;
            SRec.msg = msg;
            SRec.node = node;
            if (ReceiveMsgHandler != null)
                ReceiveMsgHandler(msg, node);
        }

        /// <summary>
        /// For example, if 120 packages were counted since the last call, this returns one item
        /// holding 120, and the next call counts from 0.
        /// </summary>
        public virtual TMonitorItem[] CollectItems()
        {
            List<TMonitorItem> monitors = new List<TMonitorItem>();
            monitors.Add(new TMonitorItem(TMonitorDefinition.DeviceCommPackageInput, FDevicePackageInputCount));
            //計數歸零
            FDevicePackageInputCount = 0;
            return monitors.ToArray();
        }

        private void SendOut(object aobject)
        {
            ReceiveMsgHandler(((SSendOutData)aobject).msg, ((SSendOutData)aobject).node);
        }

        /// <summary>
        /// Gives a connection's address as log text: IP and port of a network connection, the
        /// phone number of an SMS one, the port of a console one.
        /// </summary>
        protected string GetConnectionInfoString(TConnection Connection, out IPAddress IP, out int Port, out string PhoneNumber)
        {
            // The out values are reset first, so a null connection or null connection info yields
            // IP null, Port 0, an empty PhoneNumber and an empty string.
            IP = null;
            Port = 0;
            PhoneNumber = "";
            if (Connection == null || Connection.ConnectionInfo == null)
                return "";
            IP = Connection.ConnectionInfo.GetIpAddress();
            Port = Connection.ConnectionInfo.GetPort();
            // IP and port are read for every type before the switch. For example, a console
            // connection on port 3 returns "Console |3". The tcp, udp and any other type take the
            // IP form.
            switch (Connection.ConnectType)
            {
                case EConnectionType.sms:
                    PhoneNumber = ((TConnectionInfo_SMS)Connection.ConnectionInfo).PhoneNumber;
                    return "PhoneNumber |" + PhoneNumber;
                case EConnectionType.console:
                    return "Console |" + Port.ToString();
                default:
                    return "IP |" + IP.ToString() + " |Port |" + Port.ToString();
            }
        }

        public EDeviceCommState DeviceCommState { get { return FDeviceCommState; } }

        public EConnectionType ConnectionType { get { return FConnectionType; } }

        /// <summary>
        /// Passes a task report to TaskReportHandler subscribers; with none attached, it does
        /// nothing.
        /// </summary>
        protected void TaskReportEvent(TTaskReport Report, TDeviceNode node)
        {
            if (TaskReportHandler != null)
                TaskReportHandler(Report, node);
        }

        public void LogSet(TLogMgr log)
        {
            this.FDeviceCommLog = log;            
        }

        public TConnection GetConnection(TConnectionSearchKey key)
        {
            return this.FConnectionCenter.GetConnection(key);
        }

        /// <summary>
        /// Finds the connection by unit ID and removes it only if it is tcp or udp. Sms, console
        /// and unknown IDs are left as they are.
        /// </summary>
        public void DisConnect(TObjectUnit ModemID)
        {
            TConnectionSearchKey_UnitID key = new TConnectionSearchKey_UnitID(ModemID);
            TConnection conn = FConnectionCenter.GetConnection(key);
            if (conn != null)
            {
                if (conn.ConnectType == EConnectionType.udp || conn.ConnectType == EConnectionType.tcp)
                    this.FConnectionCenter.DelConnection(conn);
            }
        }        

        /// <summary>
        /// Returns at once when there is no log, so in that case no connection is removed either. A
        /// network error with a zero IP or port is treated as the listening server's error and is
        /// only logged. A real peer address is looked up again, logged with its ModemID and then
        /// deleted. Other connection types get a short log with the exception message.
        /// </summary>
        protected virtual void OnCommError(Exception ex, TConnection Connection)
        {
            if (FDeviceCommLog == null)
                return;
            if (Connection != null && (Connection.ConnectType == EConnectionType.udp || Connection.ConnectType == EConnectionType.tcp))
            {
                TConnectionInfo ConnInfo = ((TConnection_NetWork)Connection).ConnectionInfo;
                IPAddress uIPaddress = ConnInfo.GetIpAddress();
                int iport = ConnInfo.GetPort();
                string Message = "IP |" + uIPaddress.ToString() + " |Port |" + iport.ToString() + " |";
                string Exmsg = "";

                // Transport detail is added only for TCommBaseException; otherwise Exmsg stays
                // empty.
                if (ex is TCommBaseException)
                    Exmsg = ((TCommBaseException)ex).CommBaseMessage;

                if (uIPaddress.Address == 0 || iport == 0)
                {
                    //屬於Listen的Server有誤
                    if (FDeviceCommLog != null)
                    {
                        if (FDeviceCommLog.Enable)
                        {
                            TLogRecordInfo LogInfo1 = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ErrorMsg, 0);
                            FDeviceCommLog.AddLog("DEV |ERROR |CommBase Error |" + ex.Message + " |" + Exmsg + " |", LogInfo1);
                        }
                    }
                }
                else
                {
                    TConnection ErrConn = null;
                    TConnectionSearchKey key2 = new TConnectionSearchKey_IPAddress(uIPaddress, iport);
                    // If no connection matches this IP and port, nothing is logged and nothing is
                    // removed.
                    ErrConn = FConnectionCenter.GetConnection(key2);
                    if (ErrConn != null)
                    {
                        Message += "ModemID |" + ((TConnection_NetWork)ErrConn).UnitID.Base.ToString();
                        TLogRecordInfo LogInfo2 = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ErrorMsg, 0);
                        FDeviceCommLog.AddLog("DEV |ERROR |CommBase Error |" + Message + " |" + ex.Message + " |" + Exmsg + " |", LogInfo2);
                        FConnectionCenter.DelConnection(ErrConn);
                    }                                        
                }
            }
            else
            {
                TLogRecordInfo LogInfo3 = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ErrorMsg, 0);
                FDeviceCommLog.AddLog("DEV |ERROR |CommBase Error |" + ex.Message + " |", LogInfo3);
            }
        }

       

        #region struct

        /// <summary>
        /// 推到send out的資訊
        /// </summary>
        private struct SSendOutData
        {
            public TBaseMsg msg;
            public TDeviceNode node;
        }

        #endregion
    }
}
