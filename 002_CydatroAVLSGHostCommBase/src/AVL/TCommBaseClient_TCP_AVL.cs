namespace Cydatro.AVLS.GHost.CommBase.AVL
{
    using Cydatro.AVLS.GHost.Connection;

    using System;
    using System.Linq;
    using System.Net.Sockets;

    /// <summary>
    /// This class extends from TCommBaseClient_TCP and implements ICommBase_AVL
    /// This class will handle TCP comm channel as client.
    /// </summary>
    public class TCommBaseClient_TCP_AVL : TCommBaseClient_TCP, ICommBase_AVL
    {
        public DataEventHandler FDataReceiveHandler = null;
        public ErrorEventHandler FDataErrorHandler = null;

        public DataEventHandler DataReceiveHandler
        {
            get { return FDataReceiveHandler; }
            set { FDataReceiveHandler = value; }
        }

        public ErrorEventHandler DataErrorHandler
        {
            get { return FDataErrorHandler; }
            set { FDataErrorHandler = value; }
        }

        /// <summary>
        /// Constructor for TCommBaseClient_TCP_AVL() 
        /// </summary>
        public TCommBaseClient_TCP_AVL()
            : base()
        {
            FConnectionType = EConnectionType.tcp;
            OnReceiveMsg += new OnReceiveMsg_TCP(OnReceiveMsgHandler);
            OnError += new OnError_TCP(OnErrorHandler);

        }

        /// <summary>
        /// Event handler when an event occurs when a message is received.
        /// The event handler method will notify the other DataEventHandler.
        /// </summary>
        /// <param name="data">Data message received from the device. </param>
        /// <param name="receivePoint">Socket from the message is received.</param>
        private void OnReceiveMsgHandler(byte[] data, Socket receivePoint)
        {
            TConnectionInfo ConnectionInfo = new TConnectionInfo_TCP(receivePoint);
            TConnection_NetWork Connection = new TConnection_NetWork(ConnectionInfo);
            ((ICommBase_AVL)this).DataReceive(data, Connection);
        }

        /// <summary>
        /// Event handler when an error event occurs when a message is received.
        /// This event handler is set by OnError delegate.
        /// The event handler method will notify the other ErrorEventHandler.
        /// </summary>
        /// <param name="receivePoint">Socket. </param>
        /// <param name="ex">Exception raised. </param>
        private void OnErrorHandler(Socket receivePoint, Exception ex)
        {
            TConnectionInfo ConnectionInfo = new TConnectionInfo_TCP(receivePoint);
            TConnection_NetWork Connection = new TConnection_NetWork(ConnectionInfo);
            ((ICommBase_AVL)this).OnErrorException(ex, Connection);
        }


        void ICommBase_AVL.DataReceive(byte[] msg, TConnection Connection)
        {
            if (msg.Length > 0)
            {
                DataReceiveHandler(msg, Connection);
            }
        }

        void ICommBase_AVL.OnErrorException(System.Exception ex, TConnection Connection)
        {
            DataErrorHandler(ex, Connection);
        }
    }
}
