/*
 * Server transport that opens a port, takes messages from many peers, and tracks them in a
 * TConnectionCenter keyed by IP address and port. Every received buffer except a two-byte
 * heartbeat registers its sender on first sight and raises OnLineEvent. The buffer is then decoded
 * by FDataDecoder and passed first to the TAPComm_Server callbacks, then to OnReceiveMsgHandler. A
 * socket error wrapped in TCommBaseException removes the peer and raises OffLineEvent. Send
 * encodes a TDataStruct and writes it only to known peers. Enable opens the port and throws if
 * that fails.
 */
using System;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.CommBase.AVL;
namespace Cydatro.AVLS.GHost.CommBase
{
    public class TDataTransfer_Server : TDataTransfer
    {
        public delegate void OnReceiveMsg(Object sender,TDataStruct data,TConnection Connection);
        public event OnReceiveMsg OnReceiveMsgHandler;

        public delegate void OnEventHandler(Object sender,TConnection Connection);
        public event OnEventHandler OffLineEvent;
        public event OnEventHandler OnLineEvent;

        private THostSetting FBaseHost;
        /// <summary>
        /// Registry of known peers; presence here decides who counts as online and who Send will
        /// write to.
        /// </summary>
        private TConnectionCenter FConnectionCenter = new TConnectionCenter();
  
        public TDataTransfer_Server(EConnectionType CommType, EDataStructType StructType)
        {
            init(CommType, StructType, null);
        }

        public TDataTransfer_Server(EConnectionType CommType, EDataStructType StructType,Type[] ExtraType)
        {
            init(CommType, StructType,ExtraType);
        }

        /// <summary>
        /// Both constructors end here, the first with a null ExtraType. For a CommType other than
        /// tcp or udp, FCommBase stays null, and the subscriptions throw NullReferenceException.
        /// </summary>
        private void init(EConnectionType CommType, EDataStructType StructType, Type[] ExtraType)
        {
            FUnitPosition = EUnitPosition.Server;
            FConnectionType = CommType;
            switch (CommType)
            {
                case EConnectionType.tcp:
                    FCommBase = new TCommBaseServer_TCP_AVL();
                    break;
                case EConnectionType.udp:
                    FCommBase = new TCommBaseServer_UDP_AVL();
                    break;
            }
            ((ICommBase_AVL)FCommBase).DataReceiveHandler += new DataEventHandler(ReceiveMsg);
            ((ICommBase_AVL)FCommBase).DataErrorHandler += new ErrorEventHandler(OnCommError);

            FDataEncoder = TDataEncoder.GetInstance(StructType,ExtraType);
            FDataDecoder = TDataDecoder.GetInstance(StructType, ExtraType);
            FAPComm = new TAPComm_Server();
        }

        protected override void ReceiveMsg(Byte[] msg, TConnection Connection)
        {
            //filter hb
            if (msg.Length == 2)
            {
                // Any two-byte buffer whose first byte is 0xF8 or whose second is 0xFA is dropped,
                // e.g. {0xF8, 0x00}. This happens before registration, so a heartbeat alone never
                // brings a peer online.
                if (msg[0] == SyncHeader[0] || msg[1] == SyncHeader[1])
                return;
            }

            // Registration happens before decoding, so even undecodable data brings a new peer
            // online and raises OnLineEvent.
            if (!SearchConnection(Connection))
            {
                FConnectionCenter.AddConnection(Connection);
                if (OnLineEvent != null)
                    OnLineEvent(this, Connection);
            }

            // A decoder exception or a null SourceData ends processing silently, with no callback,
            // event or log.
            try
            {
                FDataDecoder.ImportData(msg );
                if (FDataDecoder.SourceData == null)
                    return;
            }
            catch (Exception)
            {
                return;
            }

            // Order is callbacks, then the OnReceiveMsgHandler event, then the log line. Each
            // reads the decoder's SourceData from this ImportData call.
            if (FDataDecoder.SourceData != null)
            {
                ((TAPComm_Server)FAPComm).OnReceiveMsg_Server(FDataDecoder.SourceData, Connection);
                if (OnReceiveMsgHandler != null)
                    OnReceiveMsgHandler(this, FDataDecoder.SourceData, Connection);
                if (FLog != null)
                    FLog.AddLog("@Receive Message" + msg.Length.ToString() + "bytes from " + Connection.ConnectionInfo.GetIpAddress().ToString());    
            }
        }

        protected override void OnCommError(Exception ex, TConnection Connection)
        {
            // A null connection skips logging but is still passed to DelConnection and
            // OffLineEvent below.
            if (FLog != null && Connection!=null)
                FLog.AddLog("@" + ex.ToString() + Connection.ConnectionInfo.GetIpAddress().ToString());

            // Only a wrapped SocketException with a non-Success code removes the peer; other
            // errors are only logged.
            if (ex is TCommBaseException)
            {
                if (((TCommBaseException)ex).Exception is System.Net.Sockets.SocketException)
                {
                    if (((System.Net.Sockets.SocketException)((TCommBaseException)ex).Exception).SocketErrorCode != System.Net.Sockets.SocketError.Success)
                    {
                        FConnectionCenter.DelConnection(Connection);
                        if (OffLineEvent != null)
                            OffLineEvent(this, Connection);
                    }
                }
            }
        }

        #region SendHB
        /// <summary>
        /// Empty, so the base heartbeat timer's ticks have no effect on the server.
        /// </summary>
        protected override void SendHB()
        {
        }

        /// <summary>
        /// Sends SyncHeader as a heartbeat to one peer. A failed send removes the peer, frees it
        /// while ignoring any error from Free, and raises OffLineEvent.
        /// </summary>
        private void DoAction(TConnection Connection)
        {   
            // Nothing is sent unless the peer's work socket still reports connected.
            if (((TConnectionInfo_TCP)((TConnection_NetWork)Connection).ConnectionInfo).WorkSocket.Connected)
        {
            Boolean Flag = false;
            switch (Connection.ConnectType)
            {
                case EConnectionType.tcp:
                    Flag = ((TCommBaseServer_TCP)FCommBase).CommandSend(SyncHeader, ((TConnectionInfo_TCP)((TConnection_NetWork)Connection).ConnectionInfo).WorkSocket);
                    break;
                case EConnectionType.udp:
                    Flag = ((TCommBaseServer_UDP)FCommBase).CommandSend(SyncHeader, ((TConnectionInfo_UDP)((TConnection_NetWork)Connection).ConnectionInfo).ReceivePoint);
                    break;
            }   
            
            if (!Flag)
            {
                FConnectionCenter.DelConnection(Connection);
                //移除後釋放資源
                try
                {
                    Connection.Free();
                }
                catch 
                {                   
                }
                if (OffLineEvent != null)
                    OffLineEvent(this, Connection);
            }
        }
        }
        #endregion

        protected override void DoEnable()
        {
            // When the port fails to open, the address and port from FBaseHost go into the
            // exception text. BaseHost must be set before Enable, or this throws
            // NullReferenceException instead.
            Boolean Flag = ((TCommBaseServer)FCommBase).OpenPort();
            if (!Flag)
            {
                String LocalHost="";
                int Port=0;
                switch (FBaseHost.ConnectionType)
                {
                    case EConnectionType.tcp:
                        LocalHost = ((THostSetting_TCP)FBaseHost).LocalHost.ToString();
                        Port = ((THostSetting_TCP)FBaseHost).Port;
                        break;
                    case EConnectionType.udp:
                        LocalHost = ((THostSetting_UDP)FBaseHost).LocalHost.ToString();
                        Port = ((THostSetting_UDP)FBaseHost).Port;
                        break;
                }                
                throw new Exception("Open port fail (" + LocalHost + ":" + Port.ToString() + ")");
            }
        }

        protected override void DoDisable()
        {
            ((TCommBaseServer)FCommBase).ClosePort();
        }

        /// <summary>
        /// Returns false without sending to a peer not in the registry. Otherwise it returns true
        /// once the command is handed over, whatever CommandSend reports. The single shared encoder
        /// is filled by ImportData and read by Export right after.
        /// </summary>
        public Boolean Send(TDataStruct Data, TConnection Connection)
        {
            if (!SearchConnection(Connection))
                return false;
            FDataEncoder.ImportData(Data);
            Byte[] Cmd = FDataEncoder.Export();

            switch (Connection.ConnectType)
            {
                case EConnectionType.tcp:
                    ((TCommBaseServer_TCP)FCommBase).CommandSend(Cmd, ((TConnectionInfo_TCP)((TConnection_NetWork)Connection).ConnectionInfo).WorkSocket);
                    break;

                case EConnectionType.udp:
                    ((TCommBaseServer_UDP)FCommBase).CommandSend(Cmd, ((TConnectionInfo_UDP)((TConnection_NetWork)Connection).ConnectionInfo).ReceivePoint);
                    break;
            }

            return true;
        }

        /// <summary>
        /// The new host is passed to the comm base's HostSet at once and also kept for the error
        /// text in DoEnable.
        /// </summary>
        public THostSetting BaseHost
        {
            get { return FBaseHost; }
            set
            {
                TCommBaseServer TempCommBase = (TCommBaseServer)FCommBase;
                FBaseHost = value;
                TempCommBase.HostSet(FBaseHost);
            }
        }

        /// <summary>
        /// Checks presence only: builds an IP-and-port key, and any stored match counts, whichever
        /// object it is. A connection that is not a TConnection_NetWork makes the cast throw.
        /// </summary>
        private Boolean SearchConnection(TConnection Connection)
        {
            if (Connection == null)
                return false;

            TConnection_NetWork ConnectionNet = (TConnection_NetWork)Connection;
            TConnectionInfo ConnectionInfo = ConnectionNet.ConnectionInfo;
            TConnectionSearchKey Key = new TConnectionSearchKey_IPAddress(ConnectionInfo.GetIpAddress(),ConnectionInfo.GetPort());
            TConnection SearchTarget = FConnectionCenter.GetConnection(Key);
            if (SearchTarget == null)
                return false;

            return true;
        }
    }
}
