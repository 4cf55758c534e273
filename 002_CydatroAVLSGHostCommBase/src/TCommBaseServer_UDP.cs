/*
 * Runs a UDP receiver bound to LocalHost:Port that posts one asynchronous receive at a time and
 * raises OnReceiveMsg with each datagram and its sender. OpenPort binds a new exclusive UdpClient
 * and marks the status Open before the first receive. Each callback posts the next receive only
 * while the port is open and the callback's client is still the current one. CommandSend replies
 * through the same client.
 */
using System;
using System.Net;
using System.Net.Sockets;
using Cydatro.AVLS.GHost.Connection;

namespace Cydatro.AVLS.GHost.CommBase
{
	/// <summary>
	/// UDP伺服端：在LocalHost:Port接收封包，收到的bytes連同來源IPEndPoint交給OnReceiveMsg；
	/// CommandSend回送給指定的IPEndPoint
	/// </summary>
	public class TCommBaseServer_UDP : TCommBaseServer
	{
		public event OnReceiveMsg_UDP OnReceiveMsg;
		public event OnError_UDP OnError;
		private IPAddress FLocalHost = IPAddress.Any;
		private int FPort = 0;
		private UdpClient Fserver = null;
		
		public TCommBaseServer_UDP()
		{
			FConnectionType = EConnectionType.udp;
			FCommStatus = ECommStatus.Close;
		}
		
		public IPAddress LocalHost
		{
			get {
				return FLocalHost;
			}
			set {
				FLocalHost = value;
			}
		}
		
		public int Port
		{
			get {
				return FPort;
			}
			set {
				FPort = value;
			}
		}
		
		public override void HostSet(THostSetting HostSetting)
		{
			if(HostSetting.ConnectionType == EConnectionType.udp){
				FLocalHost = ((THostSetting_UDP)HostSetting).LocalHost;
				FPort = ((THostSetting_UDP)HostSetting).Port;
			}
		}
		
		public override bool OpenPort()
		{
			ClosePort();
			try {
				// The client uses the address family of LocalHost, so an IPv6 address gives an
				// IPv6 socket.
				Fserver = new UdpClient(FLocalHost.AddressFamily) { ExclusiveAddressUse = true };
				Fserver.Client.Bind(new IPEndPoint(FLocalHost, FPort));
				Fserver.Client.ReceiveBufferSize = FBufferSize;
			} catch (Exception e) {
				if(OnError != null) OnError(null, new TCommBaseException(e, ECommBaseErrorCode.ListenError));
				return false;
			}
			FCommStatus = ECommStatus.Open;
			return Listen();
		}
		
		public override void ClosePort()
		{
			FCommStatus = ECommStatus.Close;
			if(Fserver != null)Fserver.Close();
			Fserver = null;
		}
		
		public override bool Listen()
		{
			try {
				Fserver.BeginReceive(ListenCallBack, Fserver);
				return true;
			} catch (Exception) {
				return false;
			}
		}
		
		private void ListenCallBack(IAsyncResult ar)
		{
			UdpClient server = (UdpClient)ar.AsyncState;
			IPEndPoint receivePoint = null;
			byte[] bytes = null;
			try {
				bytes = server.EndReceive(ar, ref receivePoint);
			} catch (SocketException e) {
				//10054:向遠端主機發送封包時，產生錯誤。
				if(OnError != null) OnError(receivePoint, new TCommBaseException(e, ECommBaseErrorCode.ReadCallBack1));
			} catch (ObjectDisposedException) {
				return;
			}
			
			// After a SocketException, bytes stays null, so no message is raised, but the loop
			// still continues below.
			if(bytes != null && OnReceiveMsg != null) OnReceiveMsg(bytes, receivePoint);
			
			// The server == Fserver check stops a callback from a closed or replaced client from
			// posting another receive on the current client.
			if(FCommStatus == ECommStatus.Open && server == Fserver) Listen();
		}
		
		public override bool CommandSend(byte[] data, object Arg)
		{
			IPEndPoint receivePoint = Arg as IPEndPoint;
			try {
				// Returns false when the port is closed or the argument is not an IPEndPoint.
				if(Fserver != null && receivePoint != null){
					Fserver.Send(data, data.Length, receivePoint);
					return true;
				}
			} catch (SocketException) {
			} catch (ObjectDisposedException) {
			}
			return false;
		}
	}
}
