/*
 * Models where a message came from, so the host can find that source again and then reply to it or
 * close it. TConnectionInfo subclasses hold the raw address for one transport: a socket endpoint,
 * a UDP endpoint, a phone number with a port, or a serial port number. They compare by value.
 * TConnection subclasses wrap such an info together with identifiers such as a unit ID, and
 * implement Identify, Free and Equals. TConnectionCenter stores TConnection objects and finds them
 * by passing a search key to each one's Identify, which returns false for key types its transport
 * does not handle.
 */
using System;
using System.Net.Sockets;
using System.Net;
using Cydatro.AVLS.GHost.Utility.Common;

namespace Cydatro.AVLS.GHost.Connection
{
    /// <summary>
    /// enum EConnectionType
    /// 用來定義連線到CommBase的型態
    /// 
    /// none    未定義
    /// tcp     tcp
    /// udp     udp
    /// sms     簡訊
    /// console Modem &amp; 232 Cable
    /// </summary>
    public enum EConnectionType : int
    {
        none = 0,
        tcp = 1,
        udp = 2,
        sms = 3,
        console = 4,
        /// <summary>
        /// system is a virtual connection with no transport of its own; none of the info classes
        /// below sets this value.
        /// </summary>
        system = 5,   //虛擬連線，表示產生有TEM判斷而產生描述檔訊息
    }

    /// <summary>
    /// Base for every connection kind. ConnectType forwards to GetConnectType, so each subclass
    /// decides its own type, and the info lives in the shared protected field set by constructors
    /// or SetConnectionInfo.
    /// </summary>
    public abstract class TConnection
    {
        protected TConnectionInfo FConnectionInfo;
        /// <summary>
        /// To indict the connection type of this TConnection
        /// </summary>
        /// <returns></returns>
        public abstract EConnectionType GetConnectType();

        /// <summary>
        /// 列舉連線物件，以findall找出與依資料個體key相等的連線個體
        /// </summary>
        public abstract bool Identify ( TConnectionSearchKey Key );

        /// <summary>
        /// 釋放當前的連線個體
        /// </summary>
        public abstract void Free();

        /// <summary>
        /// 取得當前連線個體的型態為何
        /// </summary>
        public EConnectionType ConnectType
        {
            get
            {
                // This is virtual dispatch. TConnection_Console answers console even when built
                // from a port number alone, while the other subclasses return a field set by their
                // constructors.
                return GetConnectType();
            }
        }

        public TConnectionInfo ConnectionInfo
        {
            get
            {
                return FConnectionInfo;
            }
        }

        /// <summary>
        /// Replaces the info after construction; from then on the subclasses' Identify, Free and
        /// Equals read the new value.
        /// </summary>
        public void SetConnectionInfo ( TConnectionInfo ConnectionInfo )
        {
            FConnectionInfo = ConnectionInfo;
        }
        
    }

    /// <summary>
    /// Value object describing the far end of a connection. Each subclass sets FConnectionType in
    /// its constructor, and each subclass's Equals compares it before anything else.
    /// </summary>
    public abstract class TConnectionInfo
    {
        protected EConnectionType FConnectionType;

        public abstract IPAddress GetIpAddress();

        public abstract int GetPort();

        public EConnectionType ConnectionType { get { return FConnectionType; } }
    }

    public class TConnectionInfo_TCP : TConnectionInfo
    {
        private Socket FWorkSocket;
        private IPAddress FIP;
        private int FPort;

        public TConnectionInfo_TCP ( Socket WorkSocket )
        {
            FWorkSocket = WorkSocket;
            FConnectionType = EConnectionType.tcp;
            try
            {
                // Address and port are copied once here, so GetIpAddress and GetPort keep
                // returning them after the socket closes.
                FIP = ((IPEndPoint)FWorkSocket.RemoteEndPoint).Address;
                FPort = ((IPEndPoint)FWorkSocket.RemoteEndPoint).Port;
            }
            catch ( Exception )
            {
                FIP = new IPAddress(0);
                FPort = 0;
            }
        }

        /// <summary>
        /// The finalizer only drops references; the socket itself is closed only by
        /// TConnection_NetWork.Free.
        /// </summary>
        ~TConnectionInfo_TCP ()
        {
            FWorkSocket = null;
            FIP = null;
        }

        public Socket WorkSocket { get { return FWorkSocket; } }

        public override IPAddress GetIpAddress()
        {
            return FIP;
        }

        public override int GetPort()
        {
            return FPort;
        }

        public override bool Equals(object obj)
        {
            if (!(obj is TConnectionInfo)) return false;
            // The type check runs before the casts below, so those casts only run on an info whose
            // ConnectionType is tcp.
            if (!(this.FConnectionType == ((TConnectionInfo)obj).ConnectionType)) return false;
            if (this.FIP.ToString().CompareTo(((TConnectionInfo_TCP)obj).GetIpAddress().ToString()) != 0) return false;
            if (this.FPort.ToString().CompareTo(((TConnectionInfo_TCP)obj).GetPort().ToString()) != 0) return false;
            return true;
        }
    }

    public class TConnectionInfo_UDP : TConnectionInfo
    {
        private IPEndPoint FReceivePoint;

        public TConnectionInfo_UDP ( IPEndPoint ReceivePoint )
        {
            FReceivePoint = ReceivePoint;
            FConnectionType = EConnectionType.udp;
        }

        ~TConnectionInfo_UDP ()
        {
            FReceivePoint = null;
        }

        public IPEndPoint ReceivePoint { get { return FReceivePoint; } }


        /// <summary>
        /// Address and port are read from the endpoint given to the constructor each time they are
        /// asked for.
        /// </summary>
        public override IPAddress GetIpAddress()
        {
            return FReceivePoint.Address;
        }

        public override int GetPort()
        {
            return FReceivePoint.Port;
        }


        /// <summary>
        /// Same rule as the TCP info: type first, then the address string, then the port string.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is TConnectionInfo)) return false;
            if (!(this.FConnectionType == ((TConnectionInfo)obj).ConnectionType)) return false;
            if (this.FReceivePoint.Address.ToString().CompareTo(((TConnectionInfo_UDP)obj).GetIpAddress().ToString()) != 0) return false;
            if (this.FReceivePoint.Port.ToString().CompareTo(((TConnectionInfo_UDP)obj).GetPort().ToString()) != 0) return false;
            return true;
        }
    }

    public class TConnectionInfo_SMS : TConnectionInfo
    {
        private string FPhoneNumber;
        private int FPort;
        /// <summary>
        /// The port is kept with the phone number, so two entries for one number on different ports
        /// stay distinct in Equals.
        /// </summary>
        public TConnectionInfo_SMS(string PhoneNumber, int Port)
        {
            FPhoneNumber = PhoneNumber;
            FPort = Port;
            FConnectionType = EConnectionType.sms;
        }

        public string PhoneNumber { get { return FPhoneNumber; } }

        public override int GetPort()
        {
            return FPort;
        }

        /// <summary>
        /// An SMS source has no IP address, so this returns null.
        /// </summary>
        public override IPAddress GetIpAddress()
        {
            return null;
        }

        /// <summary>
        /// Equal when both are SMS infos whose phone numbers compare equal with CompareTo and whose
        /// ports match.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is TConnectionInfo)) return false;
            if (!(FConnectionType == ((TConnectionInfo)obj).ConnectionType)) return false;
            if (FPhoneNumber.CompareTo(((TConnectionInfo_SMS)obj).PhoneNumber) != 0) return false;
            if (FPort.ToString().CompareTo(((TConnectionInfo_SMS)obj).GetPort().ToString()) != 0) return false;
            return true;
        }
    }

    /// <summary>
    /// Identifies a serial line by its port number alone.
    /// </summary>
    public class TConnectionInfo_Console:TConnectionInfo
    {
        private int FPort;
        public TConnectionInfo_Console(int Port)
        {
            FPort = Port;
            FConnectionType = EConnectionType.console;
        }
        public override int GetPort()
        {
            return FPort;
        }

        public override IPAddress GetIpAddress()
        {
            return null;
        }

        /// <summary>
        /// Two console infos match on port number only.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is TConnectionInfo)) return false;
            if (!(FConnectionType == ((TConnectionInfo)obj).ConnectionType)) return false;
            if (FPort.ToString().CompareTo(((TConnectionInfo_Console)obj).GetPort().ToString()) != 0) return false;
            return true;
        }
    }
    /// <summary>
    /// class TConnection_NetWork
    /// 用來定義一個Socket功能的類別：
    /// 基本的資訊包含連線型態與連線來源的IP與Port，還有UnitID與TransactionID
    /// 以及一個Free方法
    /// </summary>
    public class TConnection_NetWork : TConnection
    {
        /// <summary>
        /// Transaction ID 為通訊的關鍵字號。
        /// </summary>
        private TObjectUnit FTransactionID;
        /// <summary>
        /// Transaction ID 為通訊的關鍵字號。
        /// </summary>
        public TObjectUnit TransactionID
        {
            set
            {
                FTransactionID = value;
            }
            get
            {
                return FTransactionID;
            }
        }

        /// <summary>
        /// 用來識別本連線的來源單元，例如車機或使用者
        /// </summary>
        private TObjectUnit FUnitID;
        /// <summary>
        /// 用來取得本連線的來源單元
        /// </summary>
        public TObjectUnit UnitID
        {
            get
            {
                return FUnitID;
            }
        }

        /// <summary>
        /// Set from the info's type in the constructors and returned by GetConnectType; a
        /// connection built with the parameterless constructor keeps the default, none.
        /// </summary>
        protected EConnectionType FConnectionType;

        public TConnection_NetWork()
        {
        }

        /// <summary>
        /// UnitID has no setter, so this method and the three-argument constructor are the only
        /// ways to attach a unit. Until one of them sets a value, Identify with a UnitID key
        /// returns false.
        /// </summary>
        public void ChangeUnitID(TObjectUnit UnitID)
        {
            FUnitID = UnitID;
        }

        /// <summary>
        /// TConnectionInfo_NetWork建構子
        /// </summary>
        /// <param name="ConnectionInfo">連線相關資訊</param>
        public TConnection_NetWork(TConnectionInfo ConnectionInfo)
        {
            // The type is copied from the info here, so it stays fixed even if SetConnectionInfo
            // later installs an info of another type.
            FConnectionInfo = ConnectionInfo;
            FConnectionType = ConnectionInfo.ConnectionType;
        }

        public TConnection_NetWork(TObjectUnit TransactionID, TObjectUnit UnitID, TConnectionInfo ConnectionInfo)
        {
            FTransactionID = TransactionID;
            FUnitID = UnitID;
            FConnectionInfo = ConnectionInfo;
            FConnectionType = ConnectionInfo.ConnectionType;
        }

        /// <summary>
        /// 取得連線物件內的連線方式
        /// </summary>
        /// <returns>連線型態</returns>
        public override EConnectionType GetConnectType()
        {
            return FConnectionType;
        }

        /// <summary>
        /// 釋放WorkSocket
        /// </summary>
        public override void Free()
        {
            // Switches on the info's type, not on FConnectionType. Only a TCP info holds a socket
            // to release, so every other type does nothing; Shutdown with Both stops sending and
            // receiving before Close releases the socket.
            switch (FConnectionInfo.ConnectionType)
            {
                case EConnectionType.tcp:
                    ((TConnectionInfo_TCP)FConnectionInfo).WorkSocket.Shutdown(SocketShutdown.Both);
                    ((TConnectionInfo_TCP)FConnectionInfo).WorkSocket.Close();
                    break;
            }
        }

        /// <summary>
        /// UnitID keys compare the unit ID. IPAddress keys compare the address and port of a TCP or
        /// UDP info. Any other key type returns false.
        /// </summary>
        public override bool Identify(TConnectionSearchKey Key)
        {
            string Value1 = "";
            string Value2 = "";
            switch (Key.KeyType)
            {
                case EConnectionKeyType.UnitID:
                    if (FUnitID == null) return false;
                    // Different type codes never match, so an Int32 unit 1234 does not match a
                    // String key "1234".
                    if (FUnitID.GetTypeCode() != ((TConnectionSearchKey_UnitID)Key).UnitID.GetTypeCode()) return false;
                    switch (FUnitID.GetTypeCode())
                    {
                        case TypeCode.Int16:
                        case TypeCode.UInt16:
                        case TypeCode.Int32:
                        case TypeCode.UInt32:
                        case TypeCode.Int64:
                        case TypeCode.UInt64:
                            // Numeric IDs are compared through their decimal strings; an Int64 ID
                            // of 1234 and a key of Int64 1234 both become "1234" and match.
                            Value1 = FUnitID.Base.ToString();
                            Value2 = ((TConnectionSearchKey_UnitID)Key).UnitID.Base.ToString();
                            break;
                        case TypeCode.String:
                            Value1 = (String)FUnitID.Base;
                            Value2 = (String)((TConnectionSearchKey_UnitID)Key).UnitID.Base;
                            break;
                    }

                    if (Value1.CompareTo(Value2) == 0) return true;
                    return false;
                case EConnectionKeyType.IPAddress:
                    IPAddress Ipaddr = null;
                    int port = 0;
                    switch (FConnectionInfo.ConnectionType)
                    {
                        case EConnectionType.tcp:
                            Ipaddr = ((TConnectionInfo_TCP)FConnectionInfo).GetIpAddress();
                            port = ((TConnectionInfo_TCP)FConnectionInfo).GetPort();
                            break;
                        case EConnectionType.udp:
                            Ipaddr = ((TConnectionInfo_UDP)FConnectionInfo).GetIpAddress();
                            port = ((TConnectionInfo_UDP)FConnectionInfo).GetPort();
                            break; 
                    }
                    if(Ipaddr.ToString()==((TConnectionSearchKey_IPAddress)Key).IPAddr.ToString()
                        && port ==((TConnectionSearchKey_IPAddress)Key).Port)
                        return true;
                    break;
            }
           return false;
        }

        /// <summary>
        /// Equal when the connection types match, each ID matches wherever both sides have one, and
        /// the infos are equal. A null ID on either side skips that check, so a connection with no
        /// unit ID equals one that has an ID if everything else matches. List.Remove in the
        /// connection center relies on this method to choose which entry to drop.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is TConnection)) return false;
            if (!(this.ConnectType == ((TConnection)obj).ConnectType)) return false;
            if (this.FTransactionID != null && ((TConnection_NetWork)obj).TransactionID != null)
            {
                if (!this.FTransactionID.Equals(((TConnection_NetWork)obj).TransactionID)) return false;
            }
            if (this.FUnitID != null && ((TConnection_NetWork)obj).UnitID != null)
            {
                if (!this.FUnitID.Equals(((TConnection_NetWork)obj).UnitID)) return false;
            }

            // The final decision rests on the info's own Equals, which compares address and port.
            if (!this.FConnectionInfo.Equals(((TConnection)obj).ConnectionInfo)) return false;
            
            return true;
        }
    }

    public class TConnection_SMS : TConnection
    {
        protected EConnectionType FConnectionType;
        protected string FPhoneNumber;

        public TConnection_SMS(TConnectionInfo ConnectionInfo)
        {
            FConnectionType = EConnectionType.sms;
            FConnectionInfo = ConnectionInfo;
            // The phone number is copied from the info, so the info has to be a
            // TConnectionInfo_SMS for this cast to succeed.
            FPhoneNumber = ((TConnectionInfo_SMS)ConnectionInfo).PhoneNumber;
        }

        public TConnection_SMS(string PhoneNumber, TConnectionInfo ConnectionInfo)
        {
            // Here the number is taken as given and can differ from the number stored in the info.
            FPhoneNumber = PhoneNumber;
            FConnectionType = EConnectionType.sms;
            FConnectionInfo = ConnectionInfo;
        }
        public override bool Identify(TConnectionSearchKey Key)
        {
            switch (Key.KeyType)
            {
                case EConnectionKeyType.PhoneNumber:
                    // Uses string ==, an ordinal comparison; only PhoneNumber keys can match.
                    if (this.FPhoneNumber==((TConnectionSearchKey_Phone)Key).PhoneNumber)
                        return true;
                    break;
            }
            return false;
        }

        /// <summary>
        /// 由於TCP/UDP工作完後，須釋放TCP/UDP Socket(可是或是自動)，SMS沒此必要
        /// </summary>
        public override void Free()
        {
        }

        public override EConnectionType GetConnectType()
        {
            return FConnectionType;
        }

        /// <summary>
        /// Phone numbers are compared only when both are non-null; after that the infos decide, so
        /// the number and the port must both agree.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is TConnection)) return false;
            if (!(this.ConnectType == ((TConnection)obj).ConnectType)) return false;
            if (this.FPhoneNumber != null && ((TConnection_SMS)obj).PhoneNumber != null)
            {
                if (!this.FPhoneNumber.Equals(((TConnection_SMS)obj).PhoneNumber)) return false;
            }

            if (!this.FConnectionInfo.Equals(((TConnection)obj).ConnectionInfo)) return false;

            return true;
        }

        public string PhoneNumber
        {
            get
            {
                return FPhoneNumber;
            }
            // Changing the number affects Identify and Equals but leaves the number stored in the
            // info unchanged.
            set
            {
                FPhoneNumber = value;
            }
        }
    }
    public class TConnection_Console: TConnection
    {
        protected int FComPort;
        protected EConnectionType FConnectionType;
        public TConnection_Console(int ComPort)
        {
            // This constructor sets only the port and attaches no info.
            FComPort = ComPort;
        }
        public TConnection_Console(TConnectionInfo ConnectionInfo)
        {
            FConnectionType = EConnectionType.console;
            FConnectionInfo = ConnectionInfo;
            FConnectionInfo = (TConnectionInfo_Console)ConnectionInfo;
            // The port comes from the info, so the field and the info start out equal; the ComPort
            // setter later changes only this field.
            FComPort = FConnectionInfo.GetPort();
        }
        public override EConnectionType GetConnectType()
        {
            // Always answers console, whatever FConnectionType holds.
            return EConnectionType.console;
        }
        public override bool Identify(TConnectionSearchKey Key)
        {
            switch (Key.KeyType)
            {
                case EConnectionKeyType.ComPort:
                    // Only ComPort keys can match, and only on the exact port number.
                    if (this.FComPort == ((TConnectionSearchKey_ComPort)Key).ComPort)
                        return true;
                    break;
            }
            return false;
        }

        public override void Free()
        {
        }

        public int ComPort
        {
            get
            {
                return FComPort;
            }
            set
            {
                FComPort = value;
            }
        }

        /// <summary>
        /// Equal when both are console connections whose ports match (checked when this port is
        /// non-negative) and whose infos are equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is TConnection)) return false;
            if (!(this.ConnectType == ((TConnection)obj).ConnectType)) return false;
            if (this.FComPort >= 0 && obj != null)
            {
                if (!this.FComPort.Equals(((TConnection_Console)obj).ComPort)) return false;
            }
            if (!this.FConnectionInfo.Equals(((TConnection)obj).ConnectionInfo)) return false;
            return true;
        }
    }
}
