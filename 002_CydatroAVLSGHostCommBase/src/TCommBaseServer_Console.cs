/*
 * Reads and writes a serial port configured from a THostSetting_Console. HostSet must run before
 * OpenPort, which copies the settings onto the port, opens it and subscribes Port_ReceivedData;
 * under Mono a background thread polls BytesToRead and calls the same handler. Port_ReceivedData
 * joins the text left from the last call with the new text and splits it with divideStringBin on
 * the bytes 13 and 10. It raises OnReceiveMsg for each string returned and keeps what is left in
 * ReceiveBuffer.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO.Ports;
using System.Net.Sockets;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.CommBase
{
	public class TCommBaseServer_Console : TCommBaseServer
	{
		public event OnReceiveMsg_Console OnReceiveMsg;
		public event OnError_Console OnError;
		protected THostSetting_Console FHostSetting = null;
		private SerialPort port = new SerialPort();
		private string ReceiveBuffer = "";
		private System.Threading.Thread MonoPoll = null;

		public TCommBaseServer_Console()
		{
		}
		
		public override bool OpenPort()
		{
			Debug.Print("OPenPort");
			if (port.IsOpen) {
				port.Close();
			}

		    port.PortName = FHostSetting.PortName;
			port.BaudRate = FHostSetting.BaudRate;
			port.Parity = FHostSetting.Parity;
			port.DataBits = FHostSetting.DataBits;
			port.StopBits = FHostSetting.StopBits;
			port.DtrEnable = FHostSetting.DtrEnable;
			port.RtsEnable = FHostSetting.RtsEnable;				
			port.Handshake = FHostSetting.Handshake;

			try
			{
				if (port.IsOpen) ClosePort();
				port.Open();
				// The handler is added after each successful Open, and ClosePort removes it.
				port.DataReceived += Port_ReceivedData;
				//Mono不會觸發DataReceived：改由執行緒輪詢BytesToRead，呼叫同一處理函式
				if (Type.GetType("Mono.Runtime") != null)
				{
					MonoPoll = new System.Threading.Thread(PollPort);
					MonoPoll.IsBackground = true;
					MonoPoll.Start();
				}
				// Any exception while opening leaves the status Close and returns false.
				FCommStatus = ECommStatus.Open;
				return true;
			}
			catch (System.Exception)
			{
				FCommStatus = ECommStatus.Close;
				return false;
			}
		}
		
		public override void ClosePort()
		{
			Debug.Print("ClosePort");
			try {
					port.Close();
					port.DataReceived -= Port_ReceivedData;
					FCommStatus = ECommStatus.Close;
			}
			catch {}
		}
		
		/// <summary>
		/// Listen does nothing here; reading starts with OpenPort.
		/// </summary>
		public override bool Listen()
		{
			return true;
		}

		/// <summary>
		/// Arg is ignored. Returns false when the port is closed or Write throws.
		/// </summary>
		public override bool CommandSend(byte[] data, object Arg)
		{
			byte[] byteData = data;

            try {
				if (port.IsOpen) {
					port.Write(byteData, 0, byteData.Length);
					return true;
				}
			} catch (System.Exception) {
				//發生ERROR
                return false;
			}

            //保留給失敗狀況使用
            return false;
		}
		
		public override void HostSet(THostSetting HostSetting)
		{
			// Settings of any other connection type are ignored, and FHostSetting keeps its
			// previous value.
			if(HostSetting.ConnectionType == EConnectionType.console){
				FHostSetting = (THostSetting_Console)HostSetting;
			}
		}
		
		private void PollPort()
		{
			// The loop ends when the port closes or when a later OpenPort replaces MonoPoll with a
			// newer thread, so only the latest thread keeps polling.
			while (port.IsOpen && MonoPoll == System.Threading.Thread.CurrentThread)
			{
				try
				{
					// When no bytes are waiting it sleeps 20 ms. An error also waits 20 ms and the
					// loop continues.
					if (port.BytesToRead > 0)
						Port_ReceivedData(port, null);
					else
						System.Threading.Thread.Sleep(20);
				}
				catch
				{
					System.Threading.Thread.Sleep(20);
				}
			}
		}
		
		private void Port_ReceivedData(object sender, SerialDataReceivedEventArgs e)
		{			
			string str = "";	
			List<string> DataSet = null;
			try {
				str = ReceiveBuffer + port.ReadExisting();
				
				DataSet = TByteArray.divideStringBin(ref str, new byte[] {13, 10});
				// Text after the last separator stays in ReceiveBuffer, so a line split across two
				// reads is delivered whole on the later call.
				ReceiveBuffer = str;
			} catch (System.Exception exp) {
				OnError(FHostSetting.ComPort, exp);
			}
			
			if(DataSet != null)
				foreach(string s in DataSet) {
					OnReceiveMsg(s, FHostSetting.ComPort);
				}
		}
	}
}
