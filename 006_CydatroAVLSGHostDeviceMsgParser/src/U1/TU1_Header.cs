/*
 * Abstract base for message headers. Derived types report their size, type and bytes, and
 * GetInstance picks the header class from the connection type.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr; 
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{ 
     public abstract class TU1_Header 
    {
        protected EHeadeType FHeadeType;
        

        /// <summary>
        /// Read-only view of FHeadeType; only this class and its derived types can assign it.
        /// </summary>
        public EHeadeType HeadeType
        {
            get { return FHeadeType; } 
        }
     
       
	 
        public  abstract int GetHeadSize();
     	public abstract string DataToString();
        public abstract byte[] DataToBytes();
        public abstract TMsgType GetMsgType();
      
        /// <summary>
        /// tcp and udp share the GPRS header. Any connection type outside the five listed returns
        /// null, so callers must check the result.
        /// </summary>
        public static TU1_Header GetInstance(byte[] data, EMsgConnectionType ConnectionType)
        {
        
            switch (ConnectionType)
            {
            case EMsgConnectionType.tcp:
            case EMsgConnectionType.udp:
                return new TU1_Header_GPRS(data);
            case EMsgConnectionType.sms:
                return new TU1_Header_SMS(data);
            case EMsgConnectionType.console:
                return new TU1_Header_Console(data);
            case EMsgConnectionType.system:
                return new TU1_Header_System(data);
            default:
                return null;
            }
        }
    }
}
