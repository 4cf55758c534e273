/*
 * Connects a TCP stream socket and keeps one asynchronous receive pending while the link is up.
 * Connect starts the first BeginReceive. Each ReadCallback ends that receive, starts the next one,
 * then raises OnReceiveMsg with just the bytes read. Connect, CommandSend and Disconnect share the
 * SocketTo field, while callbacks use the socket stored in their state object. FCommStatus gates
 * the callbacks, so once Disconnect sets it to Close, a late callback returns without reading.
 */
using System;
using System.Text;
using System.Net.Sockets;
using System.IO;
using System.Net;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.CommBase
{
	public class TCommBaseClient_TCP : TCommBaseClient
	{
		public event OnReceiveMsg_TCP OnReceiveMsg;
		public event OnError_TCP OnError;
		private Socket SocketTo = null;
		
		public bool Connected
		{ 
			get {
				if(SocketTo != null)return SocketTo.Connected;
				else return false;
			}
		}
		
		public override void Disconnect()
		{ 
			if(FCommStatus == ECommStatus.Open){
				if(SocketTo != null)SocketTo.Close();
				FCommStatus = ECommStatus.Close;
			}
		}

		public override bool Connect(IPAddress ip, int port)
		{
			//開一個新的SocketTo
			if(SocketTo != null)SocketTo.Close();
			SocketTo = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
			
			SocketTo.SendBufferSize = FBufferSize;
			SocketTo.ReceiveBufferSize = FBufferSize;
			
			try {
				// Binding happens only when a local IP and a nonzero local port are both set;
				// otherwise the system picks them.
				if(FLocalIP != null && FLocalPort != 0) {
					SocketTo.Bind(new IPEndPoint(FLocalIP, FLocalPort));
				}
				
				SocketTo.Connect(ip,port);
				
			    TStateObject state = new TStateObject(FBufferSize);
			    
				//一定要紀錄這個一開始的Socket來和被Call Back函式裡的Socket比較，查看狀態
			    state.workSocket = SocketTo;
			    // Reads up to the socket's ReceiveBufferSize, set from FBufferSize above, into the
			    // buffer of a state object built with that same size.
			    SocketTo.BeginReceive(state.buffer, 0, SocketTo.ReceiveBufferSize, SocketFlags.None,
			                          ReadCallback, state);
			} catch (SocketException) {
				//Connect Error
				return false;
			}

			// Status becomes Open only after the connect and the first receive both succeed. A
			// SocketException leaves the status unchanged and returns false.
			FCommStatus = ECommStatus.Open;
			return true;
		}

		private void ReadCallback(IAsyncResult ar)
		{
			if(FCommStatus != ECommStatus.Open)return;
			
			TStateObject state = (TStateObject)ar.AsyncState;
			Socket sock = state.workSocket;

			//由Call Back函式中呼叫EndReceive完成讀取非同步Socket流
			//回傳值為讀到多少的Bytes
			int read = 0;
			// Locking on the socket serializes EndReceive with the next BeginReceive across
			// callback threads.
			lock (sock) {
				if(sock.Connected){
					try{
						read = sock.EndReceive(ar);
					} catch (SocketException e) {
						if(OnError != null)OnError(sock, e);
						return; //跳離ReadCallback流程
					}
				}else{
					return; //跳離ReadCallback流程
				}

				// Zero bytes read means the peer closed the stream. This is reported as a
				// SocketException with code 10058, and no further receive is started.
				if(read == 0){
					if(OnError != null)OnError(SocketTo, new SocketException(10058));
					return; //跳離ReadCallback流程
				}
			}

			// The next receive gets a fresh state object, so the current buffer can still be
			// copied after BeginReceive returns.
			TStateObject newstate = new TStateObject(FBufferSize);
			newstate.workSocket = sock;
			lock (sock) {
				//sockt已關閉造成異常
				try {
					//並且自己繼續監聽
					sock.BeginReceive(newstate.buffer, 0, sock.ReceiveBufferSize, SocketFlags.None,
					                  ReadCallback, newstate);
				}catch{}
			}
			
			//主程式的訊息事件傳送bytes陣列的封包結構
			byte[] bytes = TByteArray.GetBytes(state.buffer, 0, read);
			if(OnReceiveMsg != null) OnReceiveMsg(bytes, newstate.workSocket);
		}
		
		/// <summary>
		/// Returns true only after Send runs. With no socket it returns false silently, and with a
		/// disconnected socket it also raises OnError with code 10058.
		/// </summary>
		public override bool CommandSend(byte[] data)
		{
				try {
					if (SocketTo != null) {
						if (SocketTo.Connected) {
							SocketTo.Send(data);
							return true;
						}
					}
					
					if (SocketTo != null && !SocketTo.Connected) {
						if(OnError != null) OnError(SocketTo, new SocketException(10058));
					}
				} catch (SocketException) {
					//發生ERROR
                    return false;
				}
            //保留給失敗狀況使用
            return false;
		}
	}
}
