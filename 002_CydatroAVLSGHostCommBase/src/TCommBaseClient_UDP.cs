/*
 * Wraps a UdpClient connected to one remote endpoint: CommandSend sends datagrams, and a chain of
 * asynchronous receives takes them in. Connect optionally binds, connects and calls Listen. Each
 * ListenCallBack ends one receive, re-arms Listen and raises OnReceiveMsg with the datagram and
 * its sender. Disconnect sets the status to Close before closing the client, so callbacks that run
 * afterwards return at once.
 */
using System;
using System.Net.Sockets;
using System.Net;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.CommBase
{
	public class TCommBaseClient_UDP : TCommBaseClient
	{
		public event OnReceiveMsg_UDP OnReceiveMsg;
		public event OnError_UDP OnError;
		private UdpClient Fclient;
		//Listen到資料的ip
		private IPEndPoint FreceivePoint;
		
		/// <summary>
		/// Holds the remote endpoint given to Connect.
		/// </summary>
		private IPEndPoint localEndPoint;

		public override void Disconnect()
		{
			if(FCommStatus == ECommStatus.Open) {
				FCommStatus = ECommStatus.Close;
				if(Fclient != null)Fclient.Close();
			}
		}
		
		
		public override bool Connect(System.Net.IPAddress ip, int port)
		{ 
			try
			{
				localEndPoint = new IPEndPoint(ip, port);
				Fclient = new UdpClient();

				if(FLocalIP != null && FLocalPort != 0) {
					Fclient.Client.Bind(new IPEndPoint(FLocalIP, FLocalPort));
				}
				
				Fclient.Connect(localEndPoint);
				Listen();
				
				FCommStatus = ECommStatus.Open;
				return true;
			}
			catch {
				return false;
			}
		}
		
		public override bool CommandSend(byte[] data)
		{
			try {
				// With no client this returns true without sending; only InvalidOperationException
				// maps to false.
				if(Fclient != null) Fclient.Send(data, data.Length);
				return true;
				
			}
			catch(InvalidOperationException) {
				return false;
			}

		}
		
		private void ListenCallBack(IAsyncResult ar)
		{
			if(FCommStatus != ECommStatus.Open)return;
			
			byte[] receiveBytes;
			string receiveString;
			if(Fclient.Client != null){
				lock (Fclient) {

					try
					{
						// FreceivePoint is overwritten with the sender of this datagram and passed
						// on with the event.
						receiveBytes = Fclient.EndReceive(ar, ref FreceivePoint);
					}
					catch(ArgumentException){
						return;
					}
					catch(SocketException exp) {
						//10054:向遠端主機發送封包時，產生錯誤。
						if(OnError != null) OnError(FreceivePoint, exp);
						// After a SocketException the receive is re-armed, so one failed datagram
						// does not stop listening.
						Listen();
						return;
					}
					
					receiveString = TByteArray.ConvertToString(receiveBytes);
					Listen();
					if(OnReceiveMsg != null) OnReceiveMsg(receiveBytes, FreceivePoint);
				}			
			}
		}
		
		private void Listen()
		{
			try {
        		Fclient.BeginReceive(new AsyncCallback(ListenCallBack), null);
			}
			catch(InvalidOperationException) {
			}
			catch(Exception) {}
		}
	}
}
