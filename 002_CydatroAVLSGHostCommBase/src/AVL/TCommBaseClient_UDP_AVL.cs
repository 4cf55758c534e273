namespace Cydatro.AVLS.GHost.CommBase.AVL
{
    using Cydatro.AVLS.GHost.Connection;

    using System;
    using System.Linq;
    using System.Net;

    /// <summary>
    /// This class extends from TCommBaseClient_UDP and implements ICommBase_AVL 
    /// This class will handle UDP comm channel 
    /// </summary>
    public class TCommBaseClient_UDP_AVL : TCommBaseClient_UDP, ICommBase_AVL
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
        /// Constructor for TCommBaseClient_UDP_AVL() 
        /// </summary>
        public TCommBaseClient_UDP_AVL()
            : base()
        {
            FConnectionType = EConnectionType.udp;
            OnReceiveMsg += new OnReceiveMsg_UDP(OnReceiveMsgHandler);
            OnError += new OnError_UDP(OnErrorHandler);
        }

        /// <summary>
        /// Event handler when an event occurs when a message is received.
        /// The event handler method will notify the other DataEventHandler.
        /// </summary>
        /// <param name="data">Data message received from the device. </param>
        /// <param name="receivePoint">Remote endpoint from the message is received.</param>
        private void OnReceiveMsgHandler(byte[] data, IPEndPoint receivePoint)
        {
            TConnectionInfo ConnectionInfo = new TConnectionInfo_UDP(receivePoint);
            TConnection_NetWork Connection = new TConnection_NetWork(ConnectionInfo);
            ((ICommBase_AVL)this).DataReceive(data, Connection);
        }

        /// <summary>
        /// Event handler when an error event occurs when a message is received.
        /// This event handler is set by OnError delegate.
        /// The event handler method will notify the other ErrorEventHandler.
        /// </summary>
        /// <param name="receivePoint">Remote endpoint. </param>
        /// <param name="ex">Exception raised. </param>
        private void OnErrorHandler(IPEndPoint receivePoint, Exception ex)
        {
            TConnectionInfo ConnectionInfo = new TConnectionInfo_UDP(receivePoint);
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
