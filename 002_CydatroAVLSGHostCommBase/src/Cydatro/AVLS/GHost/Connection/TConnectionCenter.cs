/*
 * Keeps the shared list of live connections. Adds and removes happen under a lock on that list,
 * and each change raises an event. Lookups run Identify against each entry and return the first
 * match. An optional ten-second timer, switched on through KeepConnection, writes a CR LF pair to
 * each connection when AutoAck is also set, and drops any connection whose send throws.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Cydatro.AVLS.GHost.Connection;
using System.Timers;

namespace Cydatro.AVLS.GHost.Connection
{
    /// <summary>
    /// Every method here locks ConnectionList itself; code that reads the public list directly runs
    /// outside that lock.
    /// </summary>
    public class TConnectionCenter
    {
        /// <summary>
        /// 儲存目前所有連線之個體
        /// </summary>
        public List<TConnection> ConnectionList = new List<TConnection>();
        /// <summary>
        /// 新增連線事件代理：當新增連線時，triger本事件以顯示目前連線數
        /// </summary>
        public event ConnectionEventHandler NewConnection;

        /// <summary>
        /// 移除連線事件代理：當移除連線時，triger本事件以顯示目前連線數
        /// </summary>
        public event ConnectionEventHandler RemoveConnection;

        /// <summary>
        /// Pings are sent only when this flag is true and the timer is running; either one alone
        /// sends nothing.
        /// </summary>
        public bool FAutoAck = false;
        public bool AutoAck
        {
            set
            {
                FAutoAck = value;
            }
            get
            {
                return FAutoAck;
            }
        }

        public delegate void ConnectionEventHandler(TConnection conn);

        /// <summary>
        /// TConnectCenter建構子
        /// 建立連線保持用的計時器(預設停用)
        /// </summary>
        public TConnectionCenter()
        {
            // 10000 ms gives one check every ten seconds. The timer is created stopped, so nothing
            // is sent until KeepConnection is set to true.
            FOnlineTimer = new System.Timers.Timer(10000);
            FOnlineTimer.Elapsed += new ElapsedEventHandler(FOnlineTimer_Elapsed);
            FOnlineTimer.Enabled = false;
        }

        /// <summary>
        /// 新增連線個體到連線管理列表中
        /// </summary>
        /// <param name="conn">新增的連線物件個體</param>
        public void AddConnection(TConnection conn)
        {
            ChangeConnection(conn, 1);
        }

        /// <summary>
        /// 從連線管理列表中移除連線
        /// </summary>
        /// <param name="conn">欲移除的連線個體</param>
        public void DelConnection(TConnection conn)
        {
            ChangeConnection(conn, 2);
        }

        /// <summary>
        /// Mode 1 adds, mode 2 removes, and any other value does nothing. Events fire while the
        /// lock is still held, so a handler sees the list already changed.
        /// </summary>
        private void ChangeConnection(TConnection conn, int mode)
        {
            lock (this.ConnectionList)
            {
                switch (mode)
                {
                    case 1: //add
                        // Add does not check for duplicates, so adding the same connection twice
                        // stores it twice.
                        ConnectionList.Add(conn);
                        if (NewConnection != null)
                        {
                            NewConnection(conn);
                        }
                        break;
                    case 2: //remove
                        // If Free throws, the catch returns, but the finally block still removes
                        // the entry and raises RemoveConnection.
                        try
                        {
                            conn.Free();
                        }
                        catch
                        {
                            return;
                        }
                        finally
                        {
                            // List.Remove uses the overridden Equals and removes only the first
                            // entry that matches.
                            ConnectionList.Remove(conn);

                            if (RemoveConnection != null)
                            {
                                RemoveConnection(conn);
                            }
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// 清除所有列表中的連線
        /// </summary>
        public void Clear()
        {
            try
            {
                lock (this.ConnectionList)
                {
                    // Each connection is freed and reported first; the list is then emptied in one
                    // step.
                    foreach ( TConnection conn in this.ConnectionList )
                    {
                        try
                        {
                            conn.Free();
                        }
                        catch
                        {
                            return;
                        }
                        finally
                        {
                            if (RemoveConnection != null)
                            {
                                RemoveConnection(conn);
                            }
                        }
                    }

                    ConnectionList.Clear();
                }
            }
            catch ( Exception )
            {
            }
        }

        /// <summary>
        /// 根據某識別元素(例如IP或UnitID等)找到相同的連線個體
        /// </summary>
        /// <param name="key">連線搜尋條件</param>
        /// <returns>連線個體</returns>
        public virtual TConnection GetConnection ( TConnectionSearchKey key )
        {
            // Find returns the first connection whose Identify accepts the key, or null when none
            // does.
            lock (this.ConnectionList)
                return ConnectionList.Find ( delegate ( TConnection Tconn ) { return Tconn.Identify ( key ); } );
        }

        #region AutoAck
        private void FOnlineTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            if (FAutoAck)
            {
                List<TConnection> snapshot;
                lock (this.ConnectionList)
                    snapshot = new List<TConnection>(ConnectionList);
                snapshot.ForEach(DoAction);
            }
        }

        private void DoAction(TConnection Connection)
        {
            // The two bytes are a carriage return and a line feed.
            byte[] snd = new byte[2] { 0xD, 0xA };
            bool exists = false;
            try
            {
                switch (Connection.ConnectType)
                {
                    case EConnectionType.tcp:
                        ((TConnectionInfo_TCP)((TConnection_NetWork)Connection).ConnectionInfo).WorkSocket.Send(snd);
                        break;
                    case EConnectionType.udp:
                        ((TConnectionInfo_TCP)((TConnection_NetWork)Connection).ConnectionInfo).WorkSocket.Send(snd);
                        break;
                }
                // Reached only when no send threw; for connection types other than tcp and udp
                // nothing is sent and the connection is kept.
                exists = true;
            }
            catch
            {
                exists = false;
            }
            if (!exists)
            {
                // A send that threw leads to the connection being removed from the list.
                DelConnection(Connection);
                try
                {
                    Connection.Free();
                }
                catch{}
                finally
                {
                    Connection = null;
                }
            }
        }

        /// <summary>
        /// KeepConnection starts and stops this timer, and its getter reports the timer's Enabled
        /// state.
        /// </summary>
        public System.Timers.Timer FOnlineTimer;
            public bool KeepConnection
            {
                set
                {
                    // Setting Enabled and calling Start both start the timer; likewise Stop and
                    // Enabled = false both stop it.
                    if (value)
                    {
                        FOnlineTimer.Enabled = true;
                        FOnlineTimer.Start();
                    }
                    else
                    {
                        FOnlineTimer.Stop();
                        FOnlineTimer.Enabled = false;
                    }
                }
                get
                {
                    return FOnlineTimer.Enabled;
                }
            }
        #endregion
    }
}
