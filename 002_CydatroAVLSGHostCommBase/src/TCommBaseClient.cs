/*
 * Defines the common shape of a client link: subclasses connect to a remote address and port, send
 * raw bytes and disconnect, and may first bind to a local address and port. Getinstance returns
 * the TCP or UDP subclass that matches the connection type.
 */
using System.Net.Sockets;
using System.Net;
using Cydatro.AVLS.GHost.Connection;

namespace Cydatro.AVLS.GHost.CommBase
{
	public abstract class TCommBaseClient : TCommBase
	{
		protected IPAddress FLocalIP;
		protected int FLocalPort;
		
		public abstract bool Connect(IPAddress ip, int port);
		public abstract void Disconnect();
		public abstract bool CommandSend(byte[]data);
		
		public IPAddress LocalIP
		{
			get {
				return FLocalIP;
			}
			set {
				FLocalIP = value;
			}
		}
		
		public int LocalPort
		{
			get {
				return FLocalPort;
			}
			set {
				FLocalPort = value;
			}
		}
		
		/// <summary>
		/// The finalizer calls Disconnect, and the subclasses close only while their status is
		/// still Open.
		/// </summary>
		~TCommBaseClient()
		{
			Disconnect();
		}
		
		public static TCommBaseClient Getinstance(EConnectionType CommType)
		{
			switch(CommType){
				case EConnectionType.tcp:return new TCommBaseClient_TCP();
				case EConnectionType.udp:return new TCommBaseClient_UDP();
				// Any connection type other than tcp or udp gives null.
				default:return null;
			}
		}
	}
}
