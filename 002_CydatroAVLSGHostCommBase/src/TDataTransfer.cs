/*
 * Abstract base for a transport between a low-level TCommBase and a TAPComm callback dispatcher.
 * Building any subclass starts a 5-second timer that calls SendHB from then on, whatever Enable
 * says. Setting Enable stores the flag first and then calls DoEnable or DoDisable, so the subclass
 * already sees the new value. Subclasses must create FCommBase, FAPComm and the encoder and
 * decoder; RegistCallBack and SetBufferSize only forward to them.
 */
using System;
using System.Timers;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.CommBase.AVL;
using Cydatro.AVLS.GHost.Utility.ExtreSource;

namespace Cydatro.AVLS.GHost.CommBase
{
    public abstract class TDataTransfer
    {
        /// <summary>
        /// Two-byte sequence the server sends as its heartbeat and filters out of incoming data.
        /// </summary>
        protected Byte[] SyncHeader = { 0xF8, 0xFA };
        /// <summary>
        /// System.Timers.Timer raises Elapsed on a thread-pool thread, so SendHB can run at the
        /// same time as other calls on this object.
        /// </summary>
        private Timer HeartbeatTime = new Timer(5000);
        protected bool FEnable = false;
        protected int FIndex = 0;
        protected TCommBase FCommBase;
        protected TAPComm FAPComm;
        protected TLogMgr FLog;
        protected EUnitPosition FUnitPosition = EUnitPosition.none;
        protected EConnectionType FConnectionType = EConnectionType.none;
        protected TDataEncoder FDataEncoder;
        protected TDataDecoder FDataDecoder;

        protected abstract void ReceiveMsg(Byte[] msg, TConnection Connection);
        protected abstract void OnCommError(Exception ex, TConnection Connection);

        protected abstract void SendHB();

        public TDataTransfer()
        {
            // Starts in the base constructor, before the derived constructor body has run.
            HeartbeatTime.Elapsed += new ElapsedEventHandler(HeartbeatTime_Elapsed);
            HeartbeatTime.Start();
        }

        ~TDataTransfer()
        {
            HeartbeatTime.Stop();
            HeartbeatTime = null;
        }

        private void HeartbeatTime_Elapsed(object sender, ElapsedEventArgs e)
        {
            SendHB();
        }

        public bool Enable
        {
            get { return FEnable; }
            set
            {
                FEnable = value;
                if (FEnable)
                {
                    DoEnable();
                }
                else
                {
                    DoDisable();
                }
            }
        }
        protected abstract void DoEnable();
        protected abstract void DoDisable();

        public void RegistCallBack(TCallBackInfo CallBackInfo)
        {
            // Depends on a subclass having assigned FAPComm; the server does this in init.
            FAPComm.RegistCallBack(CallBackInfo);
        }

        public void LogSet(TLogMgr log)
        {
            FLog = log;
        }

        public void SetBufferSize(int BufferSize)
        {
            // Does nothing when no comm base has been created.
            if (FCommBase != null)
            {
                FCommBase.BufferSize = BufferSize;
            }
        }        

        public int Index
        {
            get { return FIndex; }
            set { FIndex = value; }
        }
    }
}
