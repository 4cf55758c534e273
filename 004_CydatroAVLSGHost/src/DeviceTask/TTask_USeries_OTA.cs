/*
 * Abstract over-the-air update task for U-series devices. It keeps the FTP details and the current
 * download step, and creates a one-shot timer set to CTimeout that is not started here. Enabling
 * or disabling the task while it is at the Begin step calls the subclass's Send.
 */
using System;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Timers;
using Cydatro.AVLS.GHost.Utility;

namespace Cydatro.AVLS.GHost.DeviceTask
{
    public abstract class TTask_USeries_OTA : TTask
    {
        /// <summary>
        /// 1000 × 60 × 10 = 600000 ms, which is ten minutes.
        /// </summary>
        protected const int CTimeout = 1000 * 60 * 10;
        protected String FFTPAddress;
        protected Int32 FPort;
        protected String FUserName;
        protected String FPassword;
        protected String FFileName;
        protected Int32 FFileSize;
        protected EUseries_OTA_DownloadStep FDownLoadStep;
        protected System.Timers.Timer Ftimer;

        public String FTPAddress { get { return FFTPAddress; } }
        public Int32 Port { get { return FPort; } }
        public String UserName { get { return FUserName; } }
        public String Password { get { return FPassword; } }
        public String FileName { get { return FFileName; } }
        public Int32 FileSize { get { return FFileSize; } }
        public EUseries_OTA_DownloadStep DownLoadStep
        {
            get { return FDownLoadStep; }
            set{ FDownLoadStep = value;}
        }
        public TTask_USeries_OTA()
        {
            FTaskType = ETaskType.USeries_OTA;
            Ftimer = new System.Timers.Timer();
            Ftimer.Interval = CTimeout;
            // With AutoReset false, the timer fires at most once per start.
            Ftimer.AutoReset = false;
        }
        public override void Stop()
        {
            FEnable = false;
            Ftimer.Enabled = false;
            Ftimer.Close();
            // Stop is final: the timer is disposed and cleared, and the task is marked TaskError.
            Ftimer = null;
            this.FTaskStatus = ETaskStatus.TaskError;
        }
        protected override void SetEnable(bool status)
        {
            base.SetEnable(status);
            // This runs for both true and false, so disabling a task that is still at Begin, as
            // DelFTaskList does, also calls Send.
            if(FDownLoadStep == EUseries_OTA_DownloadStep.Begin)
                Send();
        }
        protected abstract void Send();
        public abstract event DeTaskEventHandler EvTimeOut;
    }
}
