/*
 * Connects the SMS channel to the ICommBase_AVL event path. The base class reports each text
 * message with the sender's phone number. That text becomes UTF-16 bytes, wrapped in an SMS
 * connection built from the phone number and FHostSetting.ComPort, and passes through DataReceive
 * to DataReceiveHandler. Errors reach DataErrorHandler through OnErrorException.
 */
namespace Cydatro.AVLS.GHost.CommBase.AVL
{
    using Cydatro.AVLS.GHost.Connection;

    using System;
    using System.IO.Ports;
    using System.Text;

    /// <summary>
    /// This class extends from TCommBaseServer_SMS and implements ICommBase_AVL 
    /// This class will handle SMS comm channel 
    /// </summary>
    public class TCommBaseServer_SMS_AVL : TCommBaseServer_SMS, ICommBase_AVL
    {
        private DataEventHandler FDataReceiveHandler = null;
        private ErrorEventHandler FDataErrorHandler = null;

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
        /// Constructor for TCommBaseServer_SMS_AVL() 
        /// </summary>
        public TCommBaseServer_SMS_AVL()
            : base()
        {
            FConnectionType = EConnectionType.sms;
            OnReceiveMsg += new OnReceiveMsg_SMS(OnReceiveMsgHandler);
            // Subscribing in the parameterless constructor means the HostSetting overload, which
            // chains here first, registers the same handlers.
            OnError += new OnError_SMS(OnErrorHandler);
        }

        /// <summary>
        /// Constructor for TCommBaseServer_SMS_AVL() 
        /// </summary>
        public TCommBaseServer_SMS_AVL(THostSetting_SMS HostSetting)
            : this()
        {
            FConnectionType = EConnectionType.sms;  
            // Both handlers read FHostSetting.ComPort, and this constructor is the only place here
            // that assigns FHostSetting.
            this.FHostSetting = HostSetting;
        }

        private void OnReceiveMsgHandler(string data, string PhoneNumber)
        {
            // The connection carries the sender's phone number alongside the port, which tells a
            // reply which handset to address.
            TConnectionInfo ConnectionInfo = new TConnectionInfo_SMS(PhoneNumber, FHostSetting.ComPort);
            TConnection_SMS Connection = new TConnection_SMS(ConnectionInfo);
            // UTF-16 little-endian doubles the length, so a 10-character SMS yields 20 bytes.
            byte[] bytedata = Encoding.Unicode.GetBytes(data);
            ((ICommBase_AVL)this).DataReceive(bytedata, Connection);
        }

        /// <summary>
        /// The phone number is not passed on; DataErrorHandler receives the exception with a null
        /// connection.
        /// </summary>
        private void OnErrorHandler(string PhoneNumber, Exception ex)
        {
            TConnectionInfo ConnectionInfo = new TConnectionInfo_SMS(PhoneNumber, FHostSetting.ComPort);
            TConnection_SMS Connection = new TConnection_SMS(ConnectionInfo);
            ((ICommBase_AVL)this).OnErrorException(ex, null);
        }

        void ICommBase_AVL.DataReceive(byte[] msg, TConnection Connection)
        {
            // Zero-length messages, such as an empty SMS body, never reach DataReceiveHandler.
            if (msg.Length > 0)
            {
                DataReceiveHandler(msg, Connection);
            }
        }

        void ICommBase_AVL.OnErrorException(System.Exception ex, TConnection Connection)
        {
            // A null DataErrorHandler makes this call throw NullReferenceException inside the
            // error path.
            DataErrorHandler(ex, Connection);
        }
    }
}
