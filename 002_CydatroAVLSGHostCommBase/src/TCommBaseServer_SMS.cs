/*
 * Sends and receives SMS through an SMSCOMM modem object, one outgoing message at a time from a
 * queue. CommandSend queues a SendingInfo, starts SendNow if no send is in flight, and blocks
 * while a helper thread watches the record's FWorkEnd flag. SendNow takes the head of SendingList,
 * hands it to the modem and starts SendTimer. Then either the modem's send event or the timer's
 * timeout finishes or requeues the record and calls SendNow for the next one. SendingList serves
 * as the lock for the queue, SendRecordNow and the timer.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO.Ports;
using System.Timers;
using System.Threading;
using Cydatro.AVLS.GHost.Connection;

namespace Cydatro.AVLS.GHost.CommBase
{
	public class TCommBaseServer_SMS : TCommBaseServer
	{
		/// <summary>
		/// This value in milliseconds is both the send timer interval and the caller's Join wait.
		/// </summary>
		private const int FSendTimeOut = 20000;
		/// <summary>
		/// FRetry counts sends made, so with this limit of 1 a failed record is never resent. After
		/// the first SendNow the record's FRetry is 1, and the check 1 &lt; 1 is false.
		/// </summary>
		private const int FRetry = 1;
		public int ModemStatus
		{
			get {
				return FModemSatatus;
			}
		}
		/// <summary>
		/// -1 until the modem reports a status. Sends are allowed only at 0, and values above 0 are
		/// raised as SMSException errors.
		/// </summary>
		private int FModemSatatus = -1;
		
		public event OnReceiveMsg_SMS OnReceiveMsg;
		public event OnError_SMS OnError;
		
		private SMSCOMM sms = new SMSCOMM();
		protected THostSetting_SMS FHostSetting = null;
		
		private List<SendingInfo> SendingList = new List<SendingInfo>();
		
		private System.Timers.Timer SendTimer = new System.Timers.Timer(FSendTimeOut);
		private SendingInfo SendRecordNow = null;
		
		internal class SendingInfo {
			private const int FWaitTimeOut = 20000;
			public string FSendData;
			public string FPhoneNumber;
			public DateTime FSendTime;
			public int FRetry;
			public short FSending_id; 
			public Thread CallBackThread;
			
			public void EndProc() {
				// Locks on the thread that called CommandSend, so CallBackThread must be set
				// before EndProc can run.
				lock (CallBackThread) {
					if (!FWorkEnd) {
						FWorkEnd = true;
					}
				}
			}
			
			public bool IsSuccess = false;
			public bool FWorkEnd = false;
		}
		
		public TCommBaseServer_SMS()
		{
			// Modem events drive everything after a send: status changes, send completion by id,
			// and incoming messages.
			sms.CommStatusEvent += new SMSCOMM.CommStatusEventHandler(ShowCommSatatus);
			sms.MessageSendEvent += new SMSCOMM.MessageSendEventHandler(ShowMessageSendEvent);
			sms.ReceiveDateEvent += new SMSCOMM.ReceiveDateEventHandler(ShowReceiveDateEvent);
			
			SendTimer.Elapsed += SendTimeOut;
			SendTimer.Enabled = false;
			FCommStatus = ECommStatus.Close;
		}
		
		public override bool OpenPort()
		{
			sms.baudRateProp = FHostSetting.BaudRate;
			sms.comPortProp = (short)FHostSetting.ComPort;
			sms.SMSServiceCenterProp = FHostSetting.SMSServiceCenter;
			sms.CommunicationMode = (int)FHostSetting.CommunicationMode;
			sms.HandshakeMode = FHostSetting.HandshakeMode;

			try {
				FCommStatus = sms.OpenPort() ? ECommStatus.Open : ECommStatus.Close;
				return FCommStatus == ECommStatus.Open;

			} catch (System.Exception) {
				FCommStatus = ECommStatus.Close;
				return false;
			}
		}
		
		public override void ClosePort()
		{
			try {
				sms.ClosePort();
				FCommStatus = ECommStatus.Close;
			} catch (System.Exception) {
			}
		}
		
		public override bool Listen()
		{
			return true;
		}

		public override bool CommandSend(byte[] data, object Arg)
		{
			// Fails at once unless the modem last reported status 0.
			if (FModemSatatus != 0)return false;
			
			// Data is decoded as ASCII, and Arg must be the destination phone number as a string.
			string command = Encoding.ASCII.GetString(data);
			string Dest = (string)Arg;
			
			SendingInfo I = NewSendInfo(command, Dest); 
			//執行緒呼叫者為Callback一方
			I.CallBackThread = Thread.CurrentThread;
			
			lock (SendingList) SendingList.Add(I);
			
			Thread WaitThread = new Thread(WaitForDoSend);
			WaitThread.Start(I);
			
			// An enabled timer means a send is in flight whose completion will call SendNow, so a
			// new send starts only when idle.
			lock (SendingList) {
				if (!SendTimer.Enabled)SendNow();
			}
			
			//執行緒等待工作完成
			WaitThread.Join(FSendTimeOut);
			
			WaitThread.Abort();
			
			// IsSuccess stays false unless the modem reported ErrorCode 0 for this record's send
			// id before the wait ended.
			return I.IsSuccess;
		}
		
		//等待指令送出...
		private void WaitForDoSend(object Arg)
		{
			int Retry = 0;
			SendingInfo I = (SendingInfo)Arg;
			while (!I.FWorkEnd) {
				Thread.Sleep(500);
				if (++Retry >= 50) {
					return;
				}
			}
		}

		public override void HostSet(THostSetting HostSetting)
		{
			if(HostSetting.ConnectionType == EConnectionType.sms){
				FHostSetting = (THostSetting_SMS)HostSetting;
			}
		}
		#region SMSCOMM Event
		private void ShowCommSatatus(int ErrorCode)
		{
			FModemSatatus = ErrorCode;
			
			if(ErrorCode > 0)
			{
				//錯誤訊息代碼轉換
				SMSException exp = new SMSException(ErrorCode);
				
				lock (SendingList) {
					if(OnError != null) {
						if (SendRecordNow != null) OnError(SendRecordNow.FPhoneNumber, exp);
						else OnError("", exp);
					}
				}
			}
		}
		
		private void ShowMessageSendEvent(short SendID, short ErrorCode)
		{
			lock (SendingList) {
				if(SendRecordNow == null)return;

				// Reports for other send ids are ignored, so a late result from an earlier send
				// does not end the current record.
				if(SendID == SendRecordNow.FSending_id) {
					if (ErrorCode == 0) {
						SendRecordNow.IsSuccess = true;
						SendRecordNow.EndProc();

					} else {
						if(SendRecordNow.FRetry < FRetry) {
							SendingList.Add(SendRecordNow);
						} else {
							SendRecordNow.IsSuccess = false;
							SendRecordNow.EndProc();
							
							//錯誤訊息代碼轉換
							SMSException exp = new SMSException(ErrorCode);
							
							if(OnError != null) OnError(SendRecordNow.FPhoneNumber, exp);
						}
					}

		   			// Clearing the current record before SendNow lets the requeued or next record
		   			// go out.
		   			SendRecordNow = null;
		   			SendNow();
				}
			}
		}
		
		private void  ShowReceiveDateEvent(string IncomingMsg, string Phone)
		{
			if(OnReceiveMsg != null)OnReceiveMsg(IncomingMsg, Phone);
		}
		#endregion
		
		private SendingInfo NewSendInfo(string Data, string Phone)
		{
			return new SendingInfo {
				FPhoneNumber = Phone,
				FSendData = Data,
				FRetry = 0,
				FSending_id = 0
			};
		}

		private void SendTimeOut(object sender, ElapsedEventArgs e)
		{
			lock (SendingList) {
				if(SendRecordNow == null)return;
				if(SendRecordNow.FRetry < FRetry) {
					SendingList.Add(SendRecordNow);
				} else {
					SendRecordNow.IsSuccess = false;
					SendRecordNow.EndProc();
					
					//錯誤訊息代碼轉換
					SMSException exp = new SMSException(99);
					if(OnError != null) OnError(SendRecordNow.FPhoneNumber, exp);
					SendRecordNow = null;
				}
				
				SendNow();
			}
		}
		
		private void SendNow()
		{
			lock (SendingList) {
				// An empty queue or a modem status other than 0 stops the timer, which marks the
				// sender as idle for CommandSend.
				if(SendingList.Count > 0 && FModemSatatus == 0) {
					SendRecordNow = SendingList[0];
					// The modem returns this id, and ShowMessageSendEvent matches on it.
					SendRecordNow.FSending_id = sms.SendData(SendRecordNow.FSendData, SendRecordNow.FPhoneNumber);
					SendRecordNow.FSendTime = DateTime.Now;
					SendRecordNow.FRetry ++;
					SendingList.RemoveAt(0);
					
					// Enabled, then Stop and Start, restarts the full 20 second timeout for each
					// new send.
					SendTimer.Enabled = true;
					SendTimer.Stop();
					SendTimer.Start();
				} else {
					SendTimer.Stop();
					SendTimer.Enabled = false;
				}
			}
		}
	}
}
