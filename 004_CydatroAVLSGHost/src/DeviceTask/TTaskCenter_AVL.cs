/*
 * Message-driven scheduler. DoTask classifies each message with GetTaskType and looks for a live
 * task of that type on the same node. It lets that task handle the message, then acts on the
 * status the task ends in. A message with no task type is returned unchanged.
 */
using System;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceComm;


namespace Cydatro.AVLS.GHost.DeviceTask
{
    /// <summary>
    /// 设备调度类，由该类来调度该任务队列，添加，更改，清除任务
    /// </summary>
    public abstract class TTaskCenter_AVL : TTaskCenter
    {
        public abstract TTask GetTaskInstance(uint TaskID, ETaskType TaskType, TBaseMsg msg, TDeviceNode node);
        public abstract ETaskType GetTaskType(TBaseMsg data, TDeviceNode node);


        public override TBaseMsg DoTask(TBaseMsg msg, TDeviceNode node)
        {

            ETaskType TaskType = GetTaskType(msg, node);
            TTask aTask = null;

            if (TaskType != ETaskType.none)
            {              
                // A match needs both the same task type and a node that Compare accepts, so one
                // device can run tasks of different types at the same time.
                aTask = this.FTaskList.Find(delegate(TTask aTask1)
                {
                    if (aTask1.TaskType.Equals(TaskType))
                    {
                        if (aTask1.node.Compare(node))
                        {
                            return true;
                        }
                    }
                    return false;
                });
                if (aTask != null)
                {
                    TBaseMsg responseMsg = aTask.DoMsg(msg, node);
                    // Finish and TaskError both report and then remove the task; Finish returns
                    // the task's reply, while TaskError hands back the original message. Waiting
                    // keeps the task and returns its reply. Reset replaces the task with a fresh
                    // one built from the same message. Any other status falls through to return
                    // msg.
                    switch (aTask.TaskStatus)
                    {
                        case ETaskStatus.Finish:
                            SendReport(aTask, node);
                            DelFTaskList(aTask);
                            return responseMsg;
                        case ETaskStatus.TaskError:
                            SendReport(aTask, node);
                            DelFTaskList(aTask);
                            return msg;
                        case ETaskStatus.Waiting:
                            SendReport(aTask, node);
                            return responseMsg;
                        case ETaskStatus.Reset:
                            this.DelFTaskList(aTask);
                            this.NewInstance(TaskType,msg,node);
                            return responseMsg;
                        default:
                            break;
                    }
                }
                else
                {
                    TTask newTask = NewInstance(TaskType, msg, node);
                    if (newTask != null)
                    {
                        // Null tells the caller that the message was taken up by a new task; msg
                        // comes back when no task could be created.
                        return null;
                    }
                    else
                        return msg;
                }
               
            }

 
                return msg;
        }

        private TTask NewInstance(ETaskType TaskType, TBaseMsg msg, TDeviceNode node)
        {
            // Each attempt takes a new number, even if the instance is then discarded.
            TTask aTask = GetTaskInstance(GetTaskID(), TaskType, msg, node);
            if (aTask != null)
            {
                // A Waiting task is listed and reported twice, once inside AddFTaskList and once
                // here. TaskError discards the task. Any other status returns the task without
                // listing it.
                switch (aTask.TaskStatus)
                { 
                    case ETaskStatus.TaskError:
                        aTask = null;
                        break;
                    case ETaskStatus.Waiting:
                        AddFTaskList(aTask);
                        SendReport(aTask, node);
                        break;
                }
            }
            return aTask;
        }
    }
}
