/*
 * Abstract task bound to one device node. It keeps an ID, a type, a status and an enable flag.
 * Subclasses handle each incoming message in DoMsg and raise EvStatusChange.
 */
using System;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceComm;


namespace Cydatro.AVLS.GHost.DeviceTask
{
    /// <summary>
    /// 任务实体 （任务产生和任务操作）
    /// </summary>
    public abstract class TTask
    {
        public delegate void DeTaskEventHandler(TTask Sender);
        public delegate Boolean HSendMsgHandler(TBaseMsg msg, TDeviceNode node);


        protected uint FTaskID;
        protected TDeviceNode Fnode;
        protected ETaskType FTaskType;
        protected ETaskStatus FTaskStatus;
        protected bool FEnable = false;
        /// <summary>
        /// Public delegates that a holder can set so that the task can send messages or report
        /// progress; both start as null.
        /// </summary>
        public HSendMsgHandler SendMsgHandler = null;
        public TTaskCenter.HTaskReportHandler HTaskReport = null;

        public uint TaskID { get { return FTaskID; } }
        public TDeviceNode node { get { return Fnode; } }
        public ETaskType TaskType { get { return FTaskType; } }
        /// <summary>
        /// 任务状态
        /// </summary>
        public ETaskStatus TaskStatus 
        {
            get { return FTaskStatus; }
            set { FTaskStatus = value; }
        }

        /// <summary>
        /// 是否启用、停用任务
        /// </summary>
        public bool Enable
        {
            get { return FEnable; }
            set
            {
                // Routing through the virtual SetEnable lets subclasses act on the change, as the
                // OTA task does by calling Send.
                SetEnable(value);
            }
        }

        protected virtual void SetEnable(bool status)
        {
            this.FEnable = status;
        }

        public void setTaskID(uint ID)
        {
            // This is the only way to change TaskID, because the property itself has no setter.
            this.FTaskID = ID;
        }

        public abstract void Stop();


        public abstract event DeTaskEventHandler EvStatusChange;
        public abstract TBaseMsg DoMsg(TBaseMsg msg, TDeviceNode node);
    }
}
