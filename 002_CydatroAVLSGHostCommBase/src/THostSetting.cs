/*
 * Holds connection settings for each link type. Each subclass constructor stamps its
 * EConnectionType, so HostSet methods can check the type before casting. TCP and UDP settings
 * carry a local address and port, SMS settings describe the modem's serial line and message mode,
 * and console settings describe a serial port.
 */
using Cydatro.AVLS.GHost.Connection;
using System.Net;
using System.IO.Ports;

namespace Cydatro.AVLS.GHost.CommBase
{
	public abstract class THostSetting
	{
		/// <summary>
		/// Only subclass constructors set this, and there is no setter, so the type is fixed once
		/// the object is built.
		/// </summary>
		protected EConnectionType FConnectionType;
		public EConnectionType ConnectionType{
			get{return FConnectionType;}
		}
	}
	
	public class THostSetting_TCP : THostSetting
	{
		private IPAddress FLocalHost;
		private int FPort;
		
		public THostSetting_TCP():base() {
			FConnectionType = EConnectionType.tcp;
		}
		
		public THostSetting_TCP(IPAddress LocalHost, int Port) : base() {
			FConnectionType = EConnectionType.tcp;
			FLocalHost = LocalHost;
			FPort = Port;
		}
		
		public int Port{
			get{return FPort;}
			set{FPort = value;}
		}
		
		public IPAddress LocalHost{
			get{return FLocalHost;}
			set{FLocalHost = value;}
		}
	}
	
	/// <summary>
	/// Identical to the TCP settings apart from the connection type it stamps.
	/// </summary>
	public class THostSetting_UDP : THostSetting
	{
		private IPAddress FLocalHost;
		private int FPort;

		public THostSetting_UDP():base() {
			FConnectionType = EConnectionType.udp;
		}	
		
		public THostSetting_UDP(IPAddress LocalHost, int Port) : base() {
			FConnectionType = EConnectionType.udp;
			FLocalHost = LocalHost;
			FPort = Port;
		}
		public int Port{
			get{return FPort;}
			set{FPort = value;}
		}
		
		public IPAddress LocalHost{
			get{return FLocalHost;}
			set{FLocalHost = value;}
		}		
	}
	
	public class THostSetting_SMS : THostSetting
	{
		/// <summary>
		/// Baud rate and port default to 0. The SMS server's OpenPort copies them unchanged to the
		/// modem, casting ComPort to short.
		/// </summary>
		private int FBaudRate = 0;
		private int FComPort = 0;
		private string FSMSServiceCenter = "";
		private Handshake FHandshake = Handshake.None;
		private ESMSCommunicationMode FCommunicationMode = ESMSCommunicationMode.PDU;
		
		public THostSetting_SMS():base() {
			FConnectionType = EConnectionType.sms;
		}
		
		/// <summary>
		/// This constructor has no explicit base() call, but the parameterless base constructor
		/// still runs first.
		/// </summary>
		public THostSetting_SMS(int BaudRate, int ComPort, string SMSServiceCenter, ESMSCommunicationMode mode, Handshake HandshakeMode){
			FConnectionType = EConnectionType.sms;
			FBaudRate = BaudRate;
			FComPort = ComPort;
			FSMSServiceCenter = SMSServiceCenter;
			FCommunicationMode = mode;
			FHandshake = HandshakeMode;
		}

		public int BaudRate{
			get{
				return FBaudRate;
			}
			set{
				FBaudRate = value;
			}			
		}
		
		public int ComPort{
			get{
				return FComPort;
			}
			set{
				FComPort = value;
			}			
		}
		
		public string SMSServiceCenter
		{
			get{
				return FSMSServiceCenter;
			}
			set{
				FSMSServiceCenter = value;
			}						
		}	
		
		/// <summary>
		/// Passed to the modem as its HandshakeMode when the SMS server opens the port.
		/// </summary>
		public Handshake HandshakeMode {
			get {
				return FHandshake;
			}
			set {
				FHandshake = value;
				
			}
		}
		
		public ESMSCommunicationMode CommunicationMode {
			get {
				return FCommunicationMode;
			}
			set {
				FCommunicationMode = value;
				
			}
		}
	}
	
	public class THostSetting_Console : THostSetting
	{
		/// <summary>
		/// Defaults give 8 data bits, one stop bit, no parity, no handshake, and DTR and RTS off.
		/// BaudRate stays 0 until it is set.
		/// </summary>
		private int FComPort = 0;
		private string FPortName = null;
		private int FBaudRate = 0;
		private Parity FParity = Parity.None;
		private int FDataBits = 8;
		private StopBits FStopBits = StopBits.One;
		private bool FDtrEnable = false;
        private bool FRtsEnable = false;
		private Handshake FHandshake = Handshake.None;
		
		public THostSetting_Console():base() {
			FConnectionType = EConnectionType.console;
		}

		/// <summary>
		/// Only baud rate and port number are set; the other line settings keep their field
		/// defaults.
		/// </summary>
		public THostSetting_Console(int BaudRate, int Port):base() {
			FConnectionType = EConnectionType.console;
			FComPort = Port;
			FBaudRate = BaudRate;
		}

		public int BaudRate{
			get{
				return FBaudRate;
			}
			set{
				FBaudRate = value;
			}			
		}
		
		public int ComPort{
			get{
				return FComPort;
			}
			set{
				FComPort = value;
			}			
		}
		
		/// <summary>
		/// 開啟的通訊埠名稱：未設定時為"COM"+ComPort；Mono下可設為SerialPort.GetPortNames()列出的裝置路徑(如/dev/ttyUSB9)
		/// </summary>
		public string PortName {
			// Example: with ComPort 3 and no name set, this yields COM3. Setting PortName back to
			// null returns to that form.
			get {
				return FPortName ?? "COM" + FComPort.ToString();
			}
			set {
				FPortName = value;
			}
		}
		
		public Parity Parity {
			get {
				return FParity;
			}
			set {
				FParity = value;
			}
		}
		
		public int DataBits {
			get {
				return FDataBits;
			}
			set {
				FDataBits = value;
			}
		}			
		
		public StopBits StopBits {
			get {
				return FStopBits;
			}
			set {
				FStopBits = value;
			}
		}	
		
		public bool DtrEnable {
		    get {
		        return FDtrEnable;
		    }
		    set {
		        FDtrEnable = value;
		    }
		}
		
	    public bool RtsEnable {
		    get {
		        return FRtsEnable;
		    }
		    set {
		        FRtsEnable = value;
		    }
		}
		
		public Handshake Handshake {
			get {
				return FHandshake;
			}
			set {
				FHandshake = value;
			}
		}	
	}
}
