/*
 * Runs a TCP listener that accepts peers asynchronously, gives each peer its own receive loop, and
 * raises OnReceiveMsg with every chunk read plus the peer socket. OpenPort closes any old
 * listener, creates a new one, marks the status Open and calls Listen to bind and begin accepting;
 * if that fails it closes the listener again. Each accept posts the next accept, and each read
 * posts the next read while the status stays Open. ClosePort sets the status to Close before
 * closing the listener, so pending callbacks can tell a shutdown from an error.
 */
using System;
using System.Net;
using System.Net.Sockets;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.CommBase
{
	/// <summary>
	/// TCP伺服端：在LocalHost:Port監聽，接受每個遠端連線並各自讀取，
	/// 收到的bytes連同該遠端的Socket交給OnReceiveMsg；CommandSend回送給指定的Socket
	/// </summary>
	public class TCommBaseServer_TCP : TCommBaseServer
	{
		public event OnReceiveMsg_TCP OnReceiveMsg;
		public event OnError_TCP OnError;
		private IPAddress FLocalHost = IPAddress.Any;
		private int FPort = 0;
		private Socket Listener = null;
		
		public TCommBaseServer_TCP()
		{
			FConnectionType = EConnectionType.tcp;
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
			// Settings of another connection type are ignored, and the previous host and port
			// stay.
			if(HostSetting.ConnectionType == EConnectionType.tcp){
				FLocalHost = ((THostSetting_TCP)HostSetting).LocalHost;
				FPort = ((THostSetting_TCP)HostSetting).Port;
			}
		}
		
		public override bool OpenPort()
		{
			ClosePort();
			Listener = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
			// Open must be set before Listen, because accepted peers keep reading only while the
			// status is Open.
			FCommStatus = ECommStatus.Open;
			if(Listen())return true;
			ClosePort();
			return false;
		}
		
		public override void ClosePort()
		{
			FCommStatus = ECommStatus.Close;
			if(Listener != null)Listener.Close();
			Listener = null;
		}
		
		public override bool Listen()
		{
			try {
				// If binding fails, for example because the port is in use, the exception goes to
				// OnError with a null socket and Listen returns false.
				Listener.Bind(new IPEndPoint(FLocalHost, FPort));
				// 100 is the backlog of pending connections.
				Listener.Listen(100);
				Listener.BeginAccept(AcceptCallback, Listener);
				return true;
			} catch (Exception e) {
				if(OnError != null) OnError(null, new TCommBaseException(e, ECommBaseErrorCode.ListenError));
				return false;
			}
		}
		
		private void AcceptCallback(IAsyncResult ar)
		{
			Socket listener = (Socket)ar.AsyncState;
			try {
				Socket peer = listener.EndAccept(ar);
				BeginRead(peer);
				listener.BeginAccept(AcceptCallback, listener);
			} catch (Exception e) {
				//監聽Socket已被ClosePort關閉時不回報
				if(FCommStatus == ECommStatus.Open && listener == Listener && OnError != null)
					OnError(null, new TCommBaseException(e, ECommBaseErrorCode.AcceptCallbackError));
			}
		}
		
		private void BeginRead(Socket peer)
		{
			TStateObject state = new TStateObject(FBufferSize);
			state.workSocket = peer;
			peer.BeginReceive(state.buffer, 0, state.buffer.Length, SocketFlags.None, ReadCallback, state);
		}
		
		private void ReadCallback(IAsyncResult ar)
		{
			TStateObject state = (TStateObject)ar.AsyncState;
			Socket peer = state.workSocket;
			int read = 0;
			try {
				read = peer.EndReceive(ar);
			} catch (SocketException e) {
				if(OnError != null) OnError(peer, new TCommBaseException(e, ECommBaseErrorCode.ReadCallBack1));
				return;
			} catch (ObjectDisposedException) {
				return;
			}
			
			if(read == 0){
				//遠端已關閉連線
				if(OnError != null) OnError(peer, new TCommBaseException(new SocketException(10058), ECommBaseErrorCode.ReadCallBack2));
				return;
			}
			
			// Only the bytes actually read are copied, so a 100-byte read into an 8192-byte buffer
			// yields a 100-byte array.
			byte[] bytes = TByteArray.GetBytes(state.buffer, 0, read);
			if(OnReceiveMsg != null) OnReceiveMsg(bytes, peer);
			
			try {
				// Each read allocates a new state and buffer; after ClosePort the peer is closed
				// instead of being read again.
				if(FCommStatus == ECommStatus.Open) BeginRead(peer);
				else peer.Close();
			} catch {}
		}
		
		public override bool CommandSend(byte[] data, object Arg)
		{
			Socket peer = Arg as Socket;
			try {
				// Returns false, without raising OnError, when the argument is not a Socket, the
				// peer is disconnected, or the send throws.
				if(peer != null && peer.Connected){
					peer.Send(data);
					return true;
				}
			} catch (SocketException) {
			} catch (ObjectDisposedException) {
			}
			return false;
		}
	}
}
