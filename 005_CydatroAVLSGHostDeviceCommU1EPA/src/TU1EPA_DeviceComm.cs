/*
 * Connects one U1EPA device transport (TCP, UDP, SMS or console, chosen in the constructor) to the
 * shared device-communication framework. Incoming buffers reach ReceiveMsg, which logs them,
 * parses them into messages and updates the shared connection center so that each network unit ID
 * is tied to its current address. It then builds a device node and raises a receive event for each
 * message. SendMsg works the other way: for network transports it looks up the unit's registered
 * connection, so a unit can only be reached after it has sent a Position or Acknowledgement
 * message; for SMS and console it addresses the phone number or port directly. Start opens the
 * transport, and Stop closes it and clears the connection center, which drops every registration.
 */
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.CommBase.AVL;
using Cydatro.AVLS.GHost.Common;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA;
using Cydatro.AVLS.GHost.DeviceTask;
using Cydatro.AVLS.GHost.Utility.Common;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System;
using System.Linq;
using System.Text;
using System.Threading;
using System.Net;
using System.IO.Ports;
using System.Globalization;


namespace Cydatro.AVLS.GHost.DeviceComm.U1EPA
{
    /// <summary>
    /// 實作 U1EPA Device Communcation.
    /// </summary>
    public class TU1EPA_DeviceComm : TDeviceComm
    {
        #region Member

        /// <summary>
        /// When true, Acknowledgement messages received over TCP or UDP are answered by sending the
        /// parsed message bytes back to the sender; the constructor turns it on.
        /// </summary>
        private bool FAutoAck;

        #endregion

        #region Property

        /// <summary>
        /// [Get/Set] 自動回應設備訊息
        /// </summary>
        public bool AutoAck
        {
            get { return FAutoAck; }
            set { FAutoAck = value; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Initial DeviceComm
        /// </summary>
        /// <param name="CommType">通訊方式</param>
        public TU1EPA_DeviceComm(EConnectionType CommType)
        {
            FAutoAck = true;                
            FDeviceType = EDeviceType.U1EPA;
            FSupportInfo = new TU1EPA_SupportInfo();
            FMsgParser = new TU1EPA_MsgParse();

            // Only these four connection types create a transport here; any other value leaves
            // FCommBase as the base class set it before the cast below.
            switch (CommType)
            {
                case EConnectionType.tcp:
                      FCommBase = new TCommBaseServer_TCP_AVL();
                    break;
                case EConnectionType.udp:
                    FCommBase = new TCommBaseServer_UDP_AVL();
                    break;

                case EConnectionType.sms:
                    FCommBase = new TCommBaseServer_SMS_AVL();
                    break;

                case EConnectionType.console:
                    FCommBase = new TCommBaseServer_Console_AVL();
                    break;
            }

            //資料接收
            ICommBase_AVL tCommBase = (ICommBase_AVL)FCommBase;
            // Every buffer the transport delivers comes into ReceiveMsg with its TConnection, and
            // transport receive errors go to OnCommError.
            tCommBase.DataReceiveHandler += new DataEventHandler(this.ReceiveMsg);

            //資料接收錯誤
            tCommBase.DataErrorHandler += new ErrorEventHandler(this.OnCommError);

        }


        #endregion

        #region Protected Method
        /// <summary>
        /// [Async] 處理接收訊息(邏輯運算)
        /// </summary>
        /// <param name="SourceData">原始資料</param>
        /// <param name="Connection">節點連線資訊</param>
        protected override void ReceiveMsg(byte[] SourceData, TConnection Connection)
        {

            // The counter is raised before parsing, so it includes packets that later fail to
            // parse or are dropped.
            FDevicePackageInputCount++;
            // This sets the culture of the handling thread to en-US, so number and date text built
            // on this thread from here on does not follow machine settings; the setting stays
            // after the method returns.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");

            TDeviceNode node = null;
            
            IPAddress IpAddres = null;
            Int32 Port = 0;
            string PhoneNumber = "";
            // This fills the IP address, port and phone number from Connection. The IP and port
            // are the search key for the network connection lookups below, and the phone number
            // goes into SMS nodes.
            string nodeString = GetConnectionInfoString(Connection, out IpAddres, out Port, out PhoneNumber);
                    
            // The raw packet is logged as hex before parsing, so a malformed packet still leaves a
            // trace.
            if (FDeviceCommLog != null)
            {
                if (FDeviceCommLog.Enable)
                {
                    //記錄封包原始資料
                    TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ProcessMsg, 0);
                    StringBuilder sb = new StringBuilder(300);
                    sb.Append("DEV |AVL_INPUT |");
                    sb.Append(nodeString);                   
                    sb.Append(" |");
                    sb.Append(TByteArray.ConverBytesToHex(SourceData));
                    if (!FDeviceCommLog.AddLog(sb.ToString(), info))
                    {
                        FDeviceCommLog.AddEvent("DC-Log wrote fail", info);
                    }
                }
            }

     
            #region Analysis Package

            try
            {
                TBaseMsg[] tAnalysisMsgs;
                try
                {
                    // A parse failure logs the node, the exception and the raw hex, then returns.
                    // The whole buffer is dropped and no event is raised.
                    tAnalysisMsgs = FMsgParser.AnalysisMsg(SourceData, GetMsgConnectionType(Connection.ConnectType));
                }
                catch (Exception ex)
                {
                    if (FDeviceCommLog != null)
                    {
                        if (FDeviceCommLog.Enable)
                        {
                            TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ErrorMsg, 0);
                            FDeviceCommLog.AddLog("DEV |ERROR |" + nodeString + " " + ex.ToString() + " |" + TByteArray.ConverBytesToHex(SourceData), info);
                        }
                    }
                    return;
                }

                // One buffer can yield several messages. Each one is handled, logged and raised on
                // its own, with its own lock.
                foreach (TBaseMsg AnalysisMsg in tAnalysisMsgs)
                {
                    node = null;

                    // A null entry ends processing of the whole array, not just that entry, so
                    // later messages in the same buffer are neither logged nor raised.
                    if (AnalysisMsg == null)
                        return;

                    bool IsLock = false;
                    TConnectionCenter tLockObj = null;
                    try
                    {
                        // Lookups, deletes and adds on the connection center run under its
                        // monitor, so the check-then-replace steps below cannot interleave with
                        // another ReceiveMsg that locks the same object. The ref flag lets the
                        // finally block release the lock only if it was actually taken.
                        Monitor.Enter(tLockObj = FConnectionCenter, ref IsLock);

                        // The message type comes from the header, and MsgInfo must be a
                        // TU1EPA_MsgInfo or the cast throws into the outer catch. Types other than
                        // the three handled leave node null, so the message is logged but no event
                        // is raised.
                        switch (((TU1EPA_MsgType)(AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.GetMsgType()).MsgType)
                        {
                            #region U1EPA_MsgType.JOIN
                            // A Response message does not change registrations. A network node is
                            // built only if a connection is already registered for this IP and
                            // port, and it takes that connection's UnitID, which must hold a
                            // string. Otherwise node stays null and no event is raised.
                            case EMsgType.U1EPA_ResponseMsg:

                                switch (Connection.ConnectType)
                                {
                                    case EConnectionType.tcp:
                                    case EConnectionType.udp:
                                        TConnectionSearchKey SearchKey = new TConnectionSearchKey_IPAddress(IpAddres, Port);
                                        TConnection_NetWork connection = FConnectionCenter.GetConnection(SearchKey) as TConnection_NetWork;

                                        if (connection != null)
                                        {
                                            TObjectUnit UnitID = new TObjectUnit((string)connection.UnitID.Base);
                                            TObjectUnit MessageID = new TObjectUnit((AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.Tag);
                                            node = new TDeviceNode_GPRS(MessageID, UnitID, EDeviceType.U1EPA);
                                            ((TDeviceNode_GPRS)node).Port = Port;
                                            ((TDeviceNode_GPRS)node).IP = IpAddres;
                                        }
                                        break;

                                    // SMS and console nodes are built from the header tag alone,
                                    // with no unit ID, addressed by phone number or port.
                                    case EConnectionType.sms:
                                        //沒有TransactionID
                                        node = new TDeviceNode_SMS(new TObjectUnit((AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.Tag), null, PhoneNumber, EDeviceType.U1EPA);
                                        break;

                                    case EConnectionType.console:
                                        //沒有TransactionID
                                        node = new TDeviceNode_Console(new TObjectUnit((AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.Tag), null, Port, EDeviceType.U1EPA);
                                        break;
                                }

                                break;
                            #endregion U1EPA_MsgType.JOIN

                            #region U1EPA_MsgType.AM 
                            // A Position message registers or refreshes the network connection
                            // under the modem ID, using the header tag as its transaction ID.
                            case EMsgType.U1EPA_PositionMsg:
                                switch (Connection.ConnectType)
                                {
                                    case EConnectionType.tcp:
                                    case EConnectionType.udp:
                                        //Update connection Transaction ID =====================================
                                        TConnection_NetWork newConnection = new TConnection_NetWork(new TObjectUnit((AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.Tag),
                                                                                    new TObjectUnit((AnalysisMsg as TU1EPA_PositionMsg).ModemID.ToString()),
                                                                                    ((TConnection_NetWork)Connection).ConnectionInfo);

                                        TConnectionSearchKey SearchKey = new TConnectionSearchKey_IPAddress(IpAddres, Port);
                                        // This reconciles the connection center. If a connection
                                        // exists at this IP and port but belongs to a different
                                        // unit, it is replaced; if it is the same unit, only its
                                        // transaction ID is updated. If nothing is at this
                                        // address, any connection still registered under the same
                                        // unit ID is removed first. For example, a unit first seen
                                        // at address A and later at address B has its A entry
                                        // deleted and a B entry added, which keeps one connection
                                        // per unit.
                                        TConnection_NetWork OriginalConnection = FConnectionCenter.GetConnection(SearchKey) as TConnection_NetWork;

                                        if (OriginalConnection != null)
                                        {
                                            SearchKey = new TConnectionSearchKey_UnitID(newConnection.UnitID);

                                            //Check Unit ID
                                            if (!OriginalConnection.Identify(SearchKey))
                                            {
                                                FConnectionCenter.DelConnection(OriginalConnection);

                                                //加入 Connection==========================================
                                                FConnectionCenter.AddConnection(newConnection);
                                            }
                                            else
                                                ((TConnection_NetWork)OriginalConnection).TransactionID = newConnection.TransactionID;

                                        }
                                        else
                                        {
                                            SearchKey = new TConnectionSearchKey_UnitID(newConnection.UnitID);
                                            TConnection_NetWork DeleteConnection = FConnectionCenter.GetConnection(SearchKey) as TConnection_NetWork;

                                            if (DeleteConnection != null)
                                                FConnectionCenter.DelConnection(DeleteConnection);

                                            //加入 Connection===============================================
                                            FConnectionCenter.AddConnection(newConnection);
                                        }
                                        //=====================================================================

                                        TObjectUnit MessageID = new TObjectUnit((AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.Tag);
                                        // The node gets the same header tag and modem ID that were
                                        // just registered, plus the sender's IP and port.
                                        TObjectUnit UnitID = new TObjectUnit((AnalysisMsg as TU1EPA_PositionMsg).ModemID.ToString());

                                        node = new TDeviceNode_GPRS(MessageID, UnitID, EDeviceType.U1EPA);
                                        ((TDeviceNode_GPRS)(node)).Port = Port;
                                        ((TDeviceNode_GPRS)(node)).IP = IpAddres;
                                        break;
                                    // SMS and console messages do not touch the connection center.
                                    // They carry the modem ID and their own address into the node.
                                    case EConnectionType.sms:
                                        //沒有TransactionID
                                        MessageID = new TObjectUnit((AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.Tag);
                                        UnitID = new TObjectUnit((AnalysisMsg as TU1EPA_PositionMsg).ModemID.ToString());

                                        node = new TDeviceNode_SMS(MessageID, UnitID, PhoneNumber, EDeviceType.U1EPA);
                                        break;

                                    case EConnectionType.console:
                                        //沒有TransactionID
                                        MessageID = new TObjectUnit((AnalysisMsg.MsgInfo as TU1EPA_MsgInfo).Header.Tag);
                                        UnitID = new TObjectUnit((AnalysisMsg as TU1EPA_PositionMsg).ModemID.ToString());

                                        node = new TDeviceNode_Console(MessageID, UnitID, Port, EDeviceType.U1EPA);
                                        break;
                                }

                                break;
                            #endregion U1EPA_MsgType.AM

                            #region U1EPA_MsgType.SYNCH
                            // An Acknowledgement message (Synch) is auto-answered only over TCP or
                            // UDP; SMS and console receive no reply.
                            case EMsgType.U1EPA_Acknowledgement:
                                
                                if (FAutoAck == true)
                                {
                                    switch (Connection.ConnectType)
                                    {
                                        case EConnectionType.tcp:                               
                                            // A TCP reply goes back on the connection's work
                                            // socket, and a UDP reply goes to the endpoint the
                                            // datagram came from.
                                            FCommBase.CommandSend(AnalysisMsg.MsgInfo.msg, ((TConnectionInfo_TCP)(((TConnection_NetWork)Connection).ConnectionInfo)).WorkSocket);                                           
                                            break;

                                        case EConnectionType.udp:
                                            FCommBase.CommandSend(AnalysisMsg.MsgInfo.msg, ((TConnectionInfo_UDP)(((TConnection_NetWork)Connection).ConnectionInfo)).ReceivePoint);                                         
                                            break;
                                    }
                                }

                                switch (Connection.ConnectType)
                                {
                                    case EConnectionType.tcp:
                                    case EConnectionType.udp:
                                        //Update connection Transaction ID =====================================
                                        TConnection_NetWork newConnection = new TConnection_NetWork(new TObjectUnit("0"),
                                                                                    new TObjectUnit((AnalysisMsg as TU1EPA_Synch).UnitID.ToString()),
                                                                                    ((TConnection_NetWork)Connection).ConnectionInfo);

                                        TConnectionSearchKey SearchKey = new TConnectionSearchKey_IPAddress(IpAddres, Port);
                                        TConnection_NetWork OriginalConnection = FConnectionCenter.GetConnection(SearchKey) as TConnection_NetWork;

                                        if (OriginalConnection != null)
                                        {
                                            SearchKey = new TConnectionSearchKey_UnitID(newConnection.UnitID);

                                            //Check Unit ID
                                            if (!OriginalConnection.Identify(SearchKey))
                                            {
                                                FConnectionCenter.DelConnection(OriginalConnection);

                                                //加入 Connection==========================================
                                                FConnectionCenter.AddConnection(newConnection);
                                            }
                                            else
                                                ((TConnection_NetWork)OriginalConnection).TransactionID = newConnection.TransactionID;

                                        }
                                        else
                                        {
                                            SearchKey = new TConnectionSearchKey_UnitID(newConnection.UnitID);
                                            TConnection_NetWork DeleteConnection = FConnectionCenter.GetConnection(SearchKey) as TConnection_NetWork;

                                            if (DeleteConnection != null)
                                                FConnectionCenter.DelConnection(DeleteConnection);

                                            //加入 Connection===============================================
                                            FConnectionCenter.AddConnection(newConnection);
                                        }

                                        break;
                                }

                                // The node is built as a GPRS node for every transport, including
                                // SMS and console, with the IP and port taken from the connection
                                // info.
                                TObjectUnit UnitID2 = new TObjectUnit((AnalysisMsg as TU1EPA_Synch).UnitID.ToString());

                                node = new TDeviceNode_GPRS(UnitID2, EDeviceType.U1EPA);
                                ((TDeviceNode_GPRS)(node)).Port = Port;
                                ((TDeviceNode_GPRS)(node)).IP = IpAddres;
                                
                                break;
                            #endregion U1EPA_MsgType.SYNCH
                        }

                    }
                    finally
                    {
                        if (IsLock)
                            Monitor.Exit(tLockObj);
                    }


                    #region Log
                    // The output log is written for every parsed message, including those where no
                    // node was built.
                    if (FDeviceCommLog != null)
                    {
                        if (FDeviceCommLog.Enable)
                        {
                            //記錄封包原始資料
                            TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ProcessMsg, 0);
                            StringBuilder sb = new StringBuilder(300);
                            sb.Append("DEV |AVL_OUTPUT |");
                            sb.Append(nodeString);
                                               
                            sb.Append(" |");
                            sb.Append(AnalysisMsg.DataToString());
                            FDeviceCommLog.AddLog(sb.ToString(), info);
                 
                        }
                    }
                    #endregion Log 

                    // The receive event is raised after the lock is released, and only when a node
                    // was built for the message.
                    if ((AnalysisMsg != null) && (node != null))
                        SendReceiveEvent(AnalysisMsg, node);
                }  

            }

            catch (Exception ex)
            {
                // Any exception while handling messages is caught here, for example a failed cast
                // or an exception thrown by an event handler. It is logged without the raw data,
                // and the rest of the buffer's messages are abandoned.
                if (FDeviceCommLog != null)
                {
                    if (FDeviceCommLog.Enable)
                    {
                        TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ErrorMsg, 0);
                        FDeviceCommLog.AddLog("DEV |ERROR |" + ex.ToString(), info);
                    }
                }
            }
            #endregion Analysis Package
        }
        /// <summary>
        /// 發送指定訊息至設備端
        /// </summary>
        /// <param name="msg">訊息內容</param>
        /// <param name="node">節點資訊</param>
        /// <returns></returns>
        public override bool SendMsg(TBaseMsg msg, TDeviceNode node)
        {
            UInt16 uTransactionID;
            TConnectionSearchKey SearchKey = null;
            byte[] DataToSend = null;
            string nodeString = "";
            bool IsSend = false;

            // A null node is logged with the message text and rejected with false before anything
            // is sent.
            if (node != null)
            {
                
                try
                {
                    // This builds a label only for the log. If the node's type does not match its
                    // NodeType, the cast exception is swallowed and the label stays empty.
                    switch(node.NodeType)
                    {
                        case ENodeType.gprs:
                            nodeString += "ModemID |" + ((TDeviceNode_GPRS)node).UnitID.ToString() + " |";
                            break;
                        case ENodeType.sms:
                            nodeString += "PhoneNumber |" + ((TDeviceNode_SMS)node).PhoneNumber + " |";
                            break;
                        case ENodeType.console:
                            nodeString += "Concole |" + ((TDeviceNode_Console)node).Port.ToString() + " |";
                            break;                               
                    }
                   
                }
                catch
                {
                    nodeString = "";
                }
            }
            else
            {

                if (FDeviceCommLog != null)
                {
                    if (FDeviceCommLog.Enable)
                    {
                        TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ProcessMsg, 0);
                        FDeviceCommLog.AddLog("DEV |ERROR |Node is null |" + msg.DataToString(), info);
                    }
                }

                return false;
            }

            if (FDeviceCommLog != null & msg != null)
            {
                if (FDeviceCommLog.Enable)
                {
                    string strToLog = "DEV |SER_INPUT |" + nodeString + msg.DataToString();
                    TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ProcessMsg, 0);
                    FDeviceCommLog.AddLog(strToLog, info);
                }
            }

            // The branch follows this instance's transport type, not the node's type. For TCP and
            // UDP the node must be a TDeviceNode_GPRS.
            switch (FCommBase.ConnectionType)
            {
                #region Net_TCP
                case EConnectionType.tcp:
                case EConnectionType.udp:
                    
                    // The connection is found by unit ID, so only units registered by a Position
                    // or Acknowledgement message in ReceiveMsg can be reached over the network.
                    SearchKey = new TConnectionSearchKey_UnitID(((TDeviceNode_GPRS)node).UnitID);
                    TConnection_NetWork connection = FConnectionCenter.GetConnection(SearchKey) as TConnection_NetWork;

                    if (connection != null)
                    {
                        EConnectionType connectType = connection.ConnectType;
                        switch (connectType)
                        {
                            #region Net_TCP
                            case EConnectionType.tcp:
                            case EConnectionType.udp:
                                {
                                    uTransactionID = 0;
                                    if (((TDeviceNode_GPRS)node).TransactionID.GetTypeCode() == TypeCode.UInt16)
                                        uTransactionID = (UInt16)((TDeviceNode_GPRS)node).TransactionID.Base;
                                    if (uTransactionID != 0)
                                        uTransactionID = uTransactionID;
                                    else
                                        uTransactionID = 0;

                                    // The connection's own type decides between socket and
                                    // endpoint. The message must be a TU1EPA_ATRequestMsg, or the
                                    // cast throws out of SendMsg.
                                    connectType = connection.ConnectType;
                                    switch (connectType)
                                    {
                                        case EConnectionType.tcp:
                                            nodeString += "IP |" + ((TConnectionInfo_TCP)((TConnection_NetWork)connection).ConnectionInfo).GetIpAddress().ToString() + " |Port |" +
                                                           ((TConnectionInfo_TCP)((TConnection_NetWork)connection).ConnectionInfo).GetPort().ToString() + " |";

                                            // The request is encoded for the transport using the
                                            // parser's DefaultEncoding.
                                            DataToSend = ((TU1EPA_ATRequestMsg)msg).Get_RequestMsg(EMsgConnectionType.tcp, FMsgParser.DefaultEncoding);
                                            IsSend = FCommBase.CommandSend(DataToSend, ((TConnectionInfo_TCP)((TConnection_NetWork)connection).ConnectionInfo).WorkSocket);
                                            break;
                                        case EConnectionType.udp:
                                            nodeString += "IP |" + ((TConnectionInfo_UDP)((TConnection_NetWork)connection).ConnectionInfo).GetIpAddress().ToString() + " |Port |" +
                                                          ((TConnectionInfo_UDP)((TConnection_NetWork)connection).ConnectionInfo).GetPort().ToString() + " |";

                                            DataToSend = ((TU1EPA_ATRequestMsg)msg).Get_RequestMsg(EMsgConnectionType.udp, FMsgParser.DefaultEncoding);
                                            IsSend = FCommBase.CommandSend(DataToSend, ((TConnectionInfo_UDP)((TConnection_NetWork)connection).ConnectionInfo).ReceivePoint);
                                            break;
                                    }

                                    // A failed network send is treated as a lost link and the unit
                                    // is disconnected by its ID. The failure is still logged and
                                    // returned below.
                                    if (IsSend == false)
                                    {
                                        DisConnect(((TDeviceNode_GPRS)node).UnitID);
                                    }
                                }
                                break;
                            #endregion Net_TCP
                        }
                    }
                    else
                    {
                        if (FDeviceCommLog != null)
                        {
                            if (FDeviceCommLog.Enable)
                            {
                                TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ProcessMsg, 0);
                                FDeviceCommLog.AddLog("DEV |ERROR |Connection not found |" + msg.DataToString(), info);
                            }
                        }
                        // When no connection is found, the method returns false without a
                        // SER_OUTPUT log entry.
                        return false;
                    }

                    break;
                #endregion

                #region SMS_AT
                // SMS and console return the send result directly, so they write no SER_OUTPUT
                // entry and do not disconnect on failure.
                case EConnectionType.sms:

                    DataToSend = ((TU1EPA_ATRequestMsg)msg).Get_RequestMsg(EMsgConnectionType.sms, FMsgParser.DefaultEncoding);
                    
                    return FCommBase.CommandSend(DataToSend, ((TDeviceNode_SMS)node).PhoneNumber);

                case EConnectionType.console:
                    DataToSend = ((TU1EPA_ATRequestMsg)msg).Get_RequestMsg(EMsgConnectionType.console, FMsgParser.DefaultEncoding);
                    return FCommBase.CommandSend(DataToSend, ((TDeviceNode_Console)node).Port);
                #endregion
            }


            // DataToSend is set only on the TCP and UDP paths, so only network sends log their hex
            // payload and result.
            if (DataToSend != null)
            {
                if (FDeviceCommLog != null)
                {
                    if (FDeviceCommLog.Enable)
                    {
                        string strToLog = "DEV |SER_OUTPUT |" + nodeString + TByteArray.ConverBytesToHex(DataToSend) + " |Send=" + IsSend.ToString();
                        TLogRecordInfo info = new TLogRecordInfo(ECommServerLogType.DeviceCommLog, ECommServerLogLevel.ProcessMsg, 0);
                        FDeviceCommLog.AddLog(strToLog, info);
                    }
                }
            }


            return IsSend;
        }


        #endregion

        #region Public Method
        /// <summary>
        /// 啟動通訊端並開始監聽
        /// </summary>
        /// <returns>啟動結果</returns>
        public override bool Start()
        {
            bool bRet;

            // Calling Start while open restarts the transport. The Stop call inside clears the
            // connection center, so every unit must register again.
            if (FDeviceCommState == EDeviceCommState.Open)
                Stop();

            // Without a transport the method returns false and leaves the state unchanged.
            if (FCommBase != null)
            {
                // On success the transport's connection type is recorded; on failure the state is
                // set to Close and false is returned.
                bRet = FCommBase.OpenPort();
                if (bRet)
                {
                    FDeviceCommState = EDeviceCommState.Open;
                    FConnectionType = FCommBase.ConnectionType;
                    return true;
                }
                else
                {
                    FDeviceCommState = EDeviceCommState.Close;
                    return false;
                }
            }
            else
                return false;
        }
        /// <summary>
        /// 停止監聽並關閉通訊端
        /// </summary>
        public override void Stop()
        {
            // Closing and clearing happen only when the state is Open, but the connection type is
            // reset to none on every call.
            if (FDeviceCommState == EDeviceCommState.Open)
            {
                if (FCommBase != null)
                {
                    FCommBase.ClosePort();
                    FConnectionCenter.Clear();

                    FDeviceCommState = EDeviceCommState.Close;
                }
            }

            FConnectionType = EConnectionType.none;
        }

        /// <summary>
        /// 設定Host在網路上的位置
        /// </summary>
        /// <param name="HostSetting">主機資訊</param>
        public override void HostSet(THostSetting HostSetting)
        {
            // The host setting is passed to the transport unchanged.
            FCommBase.HostSet(HostSetting);
        }

  

        /// <summary>
        /// Forwards a task report and its node unchanged to TaskReportEvent.
        /// </summary>
        void ReportHandler(TTaskReport Report, TDeviceNode node)
        {
            TaskReportEvent(Report, node);
        }
        #endregion

        #region NonSupport Method
        /// <summary>
        /// Task scheduling is not supported: AddTask always throws, RemoveTask always returns
        /// false, and SetRFIDDecorder ignores its argument.
        /// </summary>
        public override uint AddTask(TDeviceNode node, ETaskType type, TaskArg arg)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public override bool RemoveTask(uint TaskID)
        {
            return false;
        }

        public override void SetRFIDDecorder(ERFIDDecorder RFIDDecorder)
        {
            //do nothing
        }
        #endregion

    }
}
