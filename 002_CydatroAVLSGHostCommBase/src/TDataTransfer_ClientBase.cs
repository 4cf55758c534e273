/*
 * Client transport that keeps a link to FTargetHost alive through a reconnect timer, with a line
 * state of OffLine, Connecting or OnLine. The constructor picks a TCP or UDP AVL comm object and
 * hooks its receive and error events. Enabling starts the timer and runs one check at once. Each
 * tick stops the timer, advances the state, and restarts only while AutoReset is true. TCP goes
 * from OffLine to Connecting to OnLine across ticks, and UDP goes from OffLine to OnLine in one
 * step. Socket errors and changes to TargetHost or LocalHost disconnect and fall back to OffLine,
 * as does Disable.
 */
using System;
using System.Timers;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.CommBase.AVL;
namespace Cydatro.AVLS.GHost.CommBase
{
    public abstract class TDataTransfer_ClientBase : TDataTransfer
    {
        public delegate void OnEventHandler(Object sender);
        /// <summary>
        /// OnLineEvent and OnConnectingEvent are raised from CheckConnectTimer, so they can run on
        /// the timer's thread-pool thread.
        /// </summary>
        public virtual event OnEventHandler OffLineEvent;
        public virtual event OnEventHandler OnLineEvent;
        public virtual event OnEventHandler OnConnectingEvent;

        /// <summary>
        /// Default interval in milliseconds; ReConnectTime can change it later.
        /// </summary>
        protected const double CReConnectTime = 2000;
        protected ELineCondition FLineCondition = ELineCondition.OffLine;
        protected THostSetting FTargetHost = null;
        protected THostSetting FLocalHost = null;        
        protected System.Timers.Timer FReConnectTimer = new Timer(CReConnectTime);


        public TDataTransfer_ClientBase(EConnectionType CommType)
        {
            FUnitPosition = EUnitPosition.Client;
            FConnectionType = CommType;
            FReConnectTimer.Elapsed += new ElapsedEventHandler(CheckConnectTimer);
            FReConnectTimer.Enabled = false;
            // For any CommType other than tcp or udp, FCommBase stays null, and subscribing below
            // throws NullReferenceException.
            switch (CommType)
            {
                case EConnectionType.tcp:
                    FCommBase = new TCommBaseClient_TCP_AVL();
                    break;
                case EConnectionType.udp:
                    FCommBase = new TCommBaseClient_UDP_AVL();
                    break;
            }
            ((ICommBase_AVL)FCommBase).DataReceiveHandler += new DataEventHandler(ReceiveMsg);
            ((ICommBase_AVL)FCommBase).DataErrorHandler += new ErrorEventHandler(OnCommError);
        }

        protected override void OnCommError(Exception ex, TConnection Connection)
        {
            // The log text reads Connection.ConnectionInfo, so Connection must not be null while a
            // log is set.
            if (FLog != null)
                FLog.AddLog("@" + ex.ToString() + Connection.ConnectionInfo.GetIpAddress().ToString());

            // Only a SocketException with a non-Success code disconnects; any other exception is
            // only logged.
            if (ex is System.Net.Sockets.SocketException)
            {
                if (((System.Net.Sockets.SocketException)ex).SocketErrorCode != System.Net.Sockets.SocketError.Success)
                {
                    // If Disconnect throws, the method returns early, leaving the state and events
                    // untouched.
                    try
                    {
                        switch (FCommBase.ConnectionType)
                        {
                            case EConnectionType.tcp:
                                ((TCommBaseClient_TCP_AVL)FCommBase).Disconnect();
                                break;
                            case EConnectionType.udp:
                                ((TCommBaseClient_UDP_AVL)FCommBase).Disconnect();
                                break;
                        }

                    }
                    catch { return; }
                    // OffLineEvent fires only on a move from OnLine, so a failure while Connecting
                    // changes the state silently.
                    if (FLineCondition == ELineCondition.OnLine)
                        if (OffLineEvent != null)
                            OffLineEvent(this);
                    FLineCondition = ELineCondition.OffLine;
                }
            }
        }

        /// <summary>
        /// Stopping first keeps ticks from overlapping while a connect runs. The finally block
        /// restarts the timer only when AutoReset is still true, which DoDisable clears, so a tick
        /// already in progress cannot revive a disabled transport.
        /// </summary>
        private void CheckConnectTimer(object sender, ElapsedEventArgs e)
        {
            try
            {
                FReConnectTimer.Stop();

                switch (FConnectionType)
                {
                    case EConnectionType.tcp:
                        //check connect feedback
                        if (FLineCondition == ELineCondition.Connecting)
                        {
                            // Settles a Connecting state left by an earlier tick: a connected
                            // socket means OnLine, otherwise OffLine, so the block below can retry
                            // in this same tick.
                            if (((TCommBaseClient_TCP)FCommBase).Connected)
                            {
                                // The inner state check is always true here, so OnLineEvent fires
                                // once on entering OnLine; the state is set to OnLine afterward
                                // even with no subscribers.
                                if (FLineCondition != ELineCondition.OnLine)
                                    if (OnLineEvent != null)
                                    {
                                        FLineCondition = ELineCondition.OnLine;
                                        OnLineEvent(this);
                                    }
                                FLineCondition = ELineCondition.OnLine;
                            }
                            else
                                FLineCondition = ELineCondition.OffLine;
                        }

                        // Example with the 2000 ms default: tick 1 calls Connect, sets Connecting
                        // and raises OnConnectingEvent. Tick 2 finds the socket connected and goes
                        // OnLine. If tick 2 finds it not connected, it falls to OffLine and
                        // retries at once, raising OnConnectingEvent again.
                        if (FTargetHost != null)
                        {
                            if (FLineCondition == ELineCondition.OffLine)
                            {
                                if (((TCommBaseClient_TCP)FCommBase).Connected == false)
                                {
                                    THostSetting_TCP ConnectInfo = (THostSetting_TCP)FTargetHost;
                                    // Success is confirmed on the next tick by reading Connected;
                                    // the state becomes Connecting whatever Connect returns.
                                    Boolean Flag = ((TCommBaseClient_TCP)FCommBase).Connect(ConnectInfo.LocalHost, ConnectInfo.Port);
                                    if (FLineCondition != ELineCondition.Connecting)
                                        if (OnConnectingEvent != null)
                                            OnConnectingEvent(this);
                                    FLineCondition = ELineCondition.Connecting;
                                    if (FLog != null)
                                    {
                                        FLog.AddLog("@Connecting to " + ConnectInfo.LocalHost.ToString() + ":" + ConnectInfo.Port.ToString());
                                    }
                                }
                            }
                        }

                        break;
                    case EConnectionType.udp:
                        if (FTargetHost != null)
                        {
                            // UDP has no handshake check: after Connect, the line counts as OnLine
                            // at once, and neither OnConnectingEvent nor OnLineEvent is raised.
                            if (FLineCondition == ELineCondition.OffLine)
                            {
                                THostSetting_UDP ConnectInfo = (THostSetting_UDP)FTargetHost;
                                ((TCommBaseClient_UDP)FCommBase).Connect(ConnectInfo.LocalHost, ConnectInfo.Port);
                                FLineCondition = ELineCondition.OnLine;
                            }
                        }
                        break;
                }
            }
            finally
            {
                // DoDisable sets AutoReset to false, so this restart is skipped after a disable.
                if (FReConnectTimer.AutoReset)
                    FReConnectTimer.Start();

            }
        }

        /// <summary>
        /// The first connect attempt runs synchronously on the caller's thread before Enable
        /// returns. The null ElapsedEventArgs is never read by the handler.
        /// </summary>
        protected override void DoEnable()
        {
            FReConnectTimer.Enabled = true;
            FReConnectTimer.AutoReset = true;

            CheckConnectTimer(this, null);
        }

        /// <summary>
        /// Clearing AutoReset stops a tick already in flight from restarting the timer. Unlike the
        /// error path, this drops to OffLine without raising OffLineEvent.
        /// </summary>
        protected override void DoDisable()
        {
            FReConnectTimer.Enabled = false;
            FReConnectTimer.AutoReset = false;
            if (FCommBase != null)
                ((TCommBaseClient)FCommBase).Disconnect();
            FLineCondition = ELineCondition.OffLine;
            if (FLog != null)
                FLog.AddLog("@Transfer Disable");

        }

        public ELineCondition LineCondition
        {
            get { return FLineCondition; }
        }

        /// <summary>
        /// Zero or negative values are ignored, keeping the previous interval.
        /// </summary>
        public double ReConnectTime
        {
            get { return FReConnectTimer.Interval; }
            set 
            { 
                if (value> 0) 
                {
                    FReConnectTimer.Interval = value;
                }
            }
        }

        public THostSetting TargetHost
        {
            get { return FTargetHost; }
            set
            {
                // Any assignment, even to the same host, disconnects and resets to OffLine; if
                // enabled, the next tick connects to the new target. FCommBase must derive from
                // TCommBaseClient for this cast.
                TCommBaseClient TempCommBase = (TCommBaseClient)FCommBase;
                
                FTargetHost = value;
                TempCommBase.Disconnect();
                if (FLineCondition == ELineCondition.OnLine)
                    if (OffLineEvent != null)
                        OffLineEvent(this);
                FLineCondition = ELineCondition.OffLine;
            }
        }
        /// <summary>
        /// Resets the link the same way as TargetHost, then copies the local IP and port into the
        /// comm object.
        /// </summary>
        public THostSetting LocalHost
        {
            get { return FLocalHost; }
            set
            {
                TCommBaseClient TempCommBase = (TCommBaseClient)FCommBase;

                FLocalHost = value;
                TempCommBase.Disconnect();
                if (FLineCondition == ELineCondition.OnLine)
                    if (OffLineEvent != null)
                        OffLineEvent(this);
                FLineCondition = ELineCondition.OffLine;

                // Reading ConnectionType needs a non-null value. The AVL casts assume that type
                // matches the CommType given to the constructor; otherwise they throw
                // InvalidCastException.
                switch (FLocalHost.ConnectionType)
                {
                    case EConnectionType.tcp:
                        ((TCommBaseClient_TCP_AVL)FCommBase).LocalIP = ((THostSetting_TCP)FLocalHost).LocalHost;
                        ((TCommBaseClient_TCP_AVL)FCommBase).LocalPort = ((THostSetting_TCP)FLocalHost).Port;

                        break;
                    case EConnectionType.udp:
                        ((TCommBaseClient_UDP_AVL)FCommBase).LocalIP = ((THostSetting_UDP)FLocalHost).LocalHost;
                        ((TCommBaseClient_UDP_AVL)FCommBase).LocalPort = ((THostSetting_UDP)FLocalHost).Port;
                      
                        break;
                }
            }
        }
    }
}
