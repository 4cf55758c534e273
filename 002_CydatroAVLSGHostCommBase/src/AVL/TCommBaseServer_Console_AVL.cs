/*
 * Connects the console channel to the ICommBase_AVL event path. Each text message from the base
 * class becomes UTF-16 bytes and is paired with a console connection built from the host setting's
 * ComPort. It then goes through DataReceive to DataReceiveHandler. Errors go through
 * OnErrorException to DataErrorHandler.
 */
namespace Cydatro.AVLS.GHost.CommBase.AVL
{
    using Cydatro.AVLS.GHost.Connection;

    using System;
    using System.Linq;
    using System.Text;
 
    /// <summary>
    /// This class extends from TCommBaseServer_Console and implements ICommBase_AVL 
    /// This class will handle Com-Port comm channel 
    /// </summary>
    public class TCommBaseServer_Console_AVL : TCommBaseServer_Console, ICommBase_AVL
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
        /// The handlers are subscribed here, so the HostSetting constructor, which chains to this
        /// one, gets them too.
        /// </summary>
        public TCommBaseServer_Console_AVL()
            : base()
        {
            FConnectionType = EConnectionType.console;
            OnReceiveMsg += new OnReceiveMsg_Console(OnReceiveMsgHandler);
            OnError += new OnError_Console(OnErrorHandler);
        }

        /// <summary>
        /// Constructor for TCommBaseServer_Console_AVL() 
        /// </summary>
        public TCommBaseServer_Console_AVL(THostSetting_Console HostSetting)
            : this()
        {
            FConnectionType = EConnectionType.console;            
            // This runs after this() has subscribed the handlers, and both handlers read
            // FHostSetting.ComPort.
            this.FHostSetting = HostSetting;
        }

        /// <summary>
        /// The Port argument is ignored; the connection info always comes from
        /// FHostSetting.ComPort.
        /// </summary>
        private void OnReceiveMsgHandler(string data, int Port)
        {
            TConnectionInfo_Console ConnectionInfo = new TConnectionInfo_Console(FHostSetting.ComPort);
            TConnection_Console Connection = new TConnection_Console(ConnectionInfo);
            // Encoding.Unicode is UTF-16 little-endian, so "AB" becomes the four bytes 41 00 42
            // 00; receivers must decode it the same way.
            byte[] bytedata = Encoding.Unicode.GetBytes(data);
            ((ICommBase_AVL)this).DataReceive(bytedata, Connection);
        }

        /// <summary>
        /// The exception reaches DataErrorHandler with a null connection, so that handler must
        /// accept null.
        /// </summary>
        private void OnErrorHandler(int Port, Exception ex)
        {
            TConnectionInfo ConnectionInfo = new TConnectionInfo_Console(FHostSetting.ComPort);
            TConnection_Console Connection = new TConnection_Console(ConnectionInfo);
            ((ICommBase_AVL)this).OnErrorException(ex, null);
        }

        void ICommBase_AVL.DataReceive(byte[] msg, TConnection Connection)
        {
            // Empty messages are dropped here; a null msg would throw when Length is read.
            if (msg.Length > 0)
            {
                // The delegate is invoked directly, so DataReceiveHandler must be assigned before
                // the base raises a message.
                DataReceiveHandler(msg, Connection);
            }
        }

        void ICommBase_AVL.OnErrorException(System.Exception ex, TConnection Connection)
        {
            DataErrorHandler(ex, Connection);
        }
    }
}
