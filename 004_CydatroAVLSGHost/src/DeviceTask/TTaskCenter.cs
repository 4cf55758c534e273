/*
 * Base for a task scheduler that serves one device type. It holds the list of live tasks, hands
 * out task numbers, and raises events when tasks are added, removed or reported. Subclasses
 * implement DoTask to route each incoming message and node to a task, and can find tasks by number
 * or by node through Compare. Adding a task fires OnTaskAdd and then sends a report. Removing a
 * task first disables it, then fires OnTaskRemove only if the task was actually in the list.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceComm;
using System.Diagnostics;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using Cydatro.AVLS.GHost.Utility.Common;



namespace Cydatro.AVLS.GHost.DeviceTask
{
    /// <summary>
    /// 设备任务调度，所有设备调度类由继承而来
    /// </summary>
    public abstract class TTaskCenter
    {
        /// <summary>
        /// 处理
        /// </summary>
        public abstract TBaseMsg DoTask(TBaseMsg msg, TDeviceNode node);
        /// <summary>
        /// 任务报告事件
        /// </summary>
        public event HTaskReportHandler TaskReportHandler
        {
            // Subscribers are stored in the private HTaskReport delegate, which SendReportEvent
            // invokes.
            add { HTaskReport += value; }
            remove { HTaskReport -= value; }
        }
        /// <summary>
        /// 在线增加任务，添加任务处理器，典型的为VT设备在线编辑
        /// </summary>
        public event DeTaskCenterEventHandler OnTaskAdd;
        /// <summary>
        /// 在线删除任务，删除任务处理器，典型的为VT设备在线删除
        /// </summary>
        public event DeTaskCenterEventHandler OnTaskRemove;
        /// <summary>
        /// 返回调度器代表的设备类型
        /// </summary>
        public EDeviceType DeviceType { get { return FDeviceType; } }


        private HTaskReportHandler HTaskReport = null;
        /// <summary>
        /// Holds the last number handed out; it starts at 0, so the first GetTaskID call returns 1.
        /// </summary>
        private uint FTaskID = 0;
        protected List<TTask> FTaskList = new List<TTask>();
        protected EDeviceType FDeviceType;
        /// <summary>
        /// Guards the counter so that concurrent GetTaskID calls each get a distinct number.
        /// </summary>
        private Object Locker = new Object();




        /// <summary>
        /// 获取下一个任务编号。任务编号范围(0 - 0xFFFFFFFF) 
        /// </summary>
        /// <returns>任务编号</returns>
        public uint GetTaskID()
        {
            lock (Locker)
            {
                // Wraps after the maximum: with FTaskID at 0xFFFFFFFF the next call returns 0,
                // then 1, and so on.
                if (UInt32.MaxValue == FTaskID)
                    FTaskID = 0;
                else
                    FTaskID++;

                return FTaskID;
            }

        }
        /// <summary>
        /// 添加一个任务。
        /// </summary>
        /// <param name="Task">任务实例</param>
        public void AddFTaskList(TTask Task)
        {
            Debug.WriteLine("AddFTaskList");
            FTaskList.Add(Task);
            if (OnTaskAdd != null)
                OnTaskAdd(Task);
            // The report goes out after all OnTaskAdd handlers have run.
            SendReport(Task, Task.node);
        }
        /// <summary>
        /// 通过任务实例来删除一个任务。
        /// </summary>
        /// <param name="Task">任务实例</param>
        /// <returns>操作</returns>
        public Boolean DelFTaskList(TTask Task)
        {
            Debug.WriteLine("DelFTaskList_Task");
            // The task is disabled before removal is attempted, so a task that is not in the list
            // is still disabled; for OTA tasks this setter can also trigger a send.
            Task.Enable = false;
            // List.Remove removes only the first equal entry and returns false if none is found,
            // in which case OnTaskRemove is not raised.
            Boolean result = FTaskList.Remove(Task);
            if (result)
            {
                if (OnTaskRemove != null)
                    OnTaskRemove(Task);
            }


            return result; 
        }


        /// <summary>
        /// 通过任务编号ID来删除任务。
        /// </summary>
        /// <param name="TaskID">任务编号ID</param>
        /// <returns>删除操作成功任务数目</returns>
        public int DelFTaskList(uint TaskID)
        {
            Debug.WriteLine("DelFTaskList_ID");
            int result = 0;

            // Matches are collected into a separate list first, so that removing them below does
            // not modify FTaskList while it is being searched; several tasks can share an ID once
            // the counter has wrapped.
            List<TTask> Tasks = FTaskList.FindAll(delegate(TTask Task) 
            {
                if (TaskID == Task.TaskID)
                    return true;
                else
                    return false;
            });
            foreach (TTask aTask in Tasks)
            {
                if (this.DelFTaskList(aTask) == true) result++;
            }

            return result;
        }

        /// <summary>
        /// 清除任务调度队列
        /// </summary>
        public void Clear()
        {
            Debug.WriteLine("Task_Clear");
            // Unlike DelFTaskList, clearing neither disables the tasks nor raises OnTaskRemove.
            FTaskList.Clear();        
        }

        /// <summary>
        /// 通过任务编号ID来查找任务。
        /// </summary>
        /// <param name="TaskID">任务ID</param>
        /// <returns>任务实例</returns>
        public TTask findTask(uint TaskID)
        {
            // Returns null when no task has that ID, and the first match when several do.
            TTask Task = FTaskList.Find(delegate(TTask aTask)
            {
                if (aTask.TaskID == TaskID)
                    return true;
                else
                    return false;
            });
            return Task;
        }



        /// <summary>
        /// 通过设备节点来寻找任务
        /// </summary>
        public TTask findTask(TDeviceNode node)
        {
            TTask aTask = FTaskList.Find(delegate(TTask aTask1)
            {
                // The stored task's node decides the match, so the Compare of that node's subclass
                // is used; returns null if no task matches.
                if (aTask1.node.Compare(node))
                    return true;
                else
                    return false;
            });
            return aTask;
        }

        /// <summary>
        /// 触发HTaskReportHandler事件
        /// </summary>
        protected void SendReportEvent(TTaskReport Report, TDeviceNode node)
        {
            if (HTaskReport != null)
            {
                HTaskReport(Report,node);
            }
         }

        /// <summary>
        /// 发送任务报告
        /// </summary>
        /// <param name="ReportTask">Task实例</param>
        protected void SendReport(TTask ReportTask, TDeviceNode node)
        {
                // Builds the report from the task through TTaskReport.GetInstance and passes it,
                // with the node, to HTaskReport subscribers.
                TTaskReport Report = TTaskReport.GetInstance(ReportTask);
                SendReportEvent(Report, node);
        }


        /// <summary>
        /// 任务管理事件触发委托
        /// </summary>
        /// <param name="Report">任务报告实例</param>
        public delegate void HTaskReportHandler(TTaskReport Report,TDeviceNode node);

        public delegate void DeTaskCenterEventHandler(TTask Task);
    }
}
