/*
 * Handles heartbeat messages that carry a six-byte real-time-clock stamp: hour, minute, second,
 * two-digit year, month, day. An instance can wrap a ready struct, take the time from a DateTime,
 * or parse a tcp or udp body that starts with modem id, message id and data length. Get_Heartbeat
 * frames the six bytes behind this header: transaction id, a zero byte, an id-type byte, the modem
 * id, the heartbeat message id and the payload length.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System;
using System.IO;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	public class TU1_PositionMsg_MsgHeartBeat: TU1_PositionMsg
	{
		private SU1_PosCommand_Heartbeat BaseData;

		#region construction
		/// <summary>
		/// Keeps the given clock data but sets no message type, ids or length, which is why
		/// Get_Heartbeat takes the modem id as a parameter.
		/// </summary>
		public TU1_PositionMsg_MsgHeartBeat(SU1_PosCommand_Heartbeat HeartbeatData)
		{
			BaseData = HeartbeatData;
		}
		

		/// <summary>
		/// Each field is cast to one byte; the year is sent as two digits, so 2024 becomes 24.
		/// </summary>
		public TU1_PositionMsg_MsgHeartBeat(DateTime RTCTime)
		{
			BaseData.RTCHour = (byte)RTCTime.Hour;
			BaseData.RTCMinute = (byte)RTCTime.Minute;
			BaseData.RTCSeconds = (byte)RTCTime.Second;
			BaseData.RTCYear = (byte)(RTCTime.Year % 100);
			BaseData.RTCMonth = (byte)RTCTime.Month;
			BaseData.RTCDay = (byte)RTCTime.Day;			
		}

		public TU1_PositionMsg_MsgHeartBeat (TU1_MsgInfo msginfo,byte[]bodyData)
			{
				FPosMsgType =  EPositionMsg_MsgType.HeartBeatMsg;
				switch(msginfo.ConnectionType)
				{
					case EMsgConnectionType.tcp:
					case EMsgConnectionType.udp:
						MsgInfo = msginfo;
						FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
						FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);
						// The length is read from the message before the clock bytes, not computed
						// from them.
						FDataLength = TByteArray.UInt16ConvertSequela(ref bodyData);
						BaseData.RTCHour = TByteArray.ByteConvert(ref bodyData);
						BaseData.RTCMinute = TByteArray.ByteConvert(ref bodyData);
						BaseData.RTCSeconds = TByteArray.ByteConvert(ref bodyData);
						BaseData.RTCYear = TByteArray.ByteConvert(ref bodyData);
						BaseData.RTCMonth = TByteArray.ByteConvert(ref bodyData);
						BaseData.RTCDay = TByteArray.ByteConvert(ref bodyData);
						// DateTime throws ArgumentOutOfRangeException for bytes that make no valid
						// date, such as month 0 or year 0. The two-digit year is used as read, so
						// 24 gives year 24.
						DateTime datetimeRTC = new DateTime((int)BaseData.RTCYear,(int)BaseData.RTCMonth,
							(int)BaseData.RTCDay,(int)BaseData.RTCHour,(int)BaseData.RTCMinute,(int)BaseData.RTCSeconds);
						break;
				}
			}
		#endregion

		public override string DataToString()
		{
			string str="";
			str += FModemID.ToString() + ",";
			str += FMessageID.ToString() + ",";
			str += FDataLength.ToString() + ",";
			str += BaseData.DataToString();
			return str;
		}

		public SU1_PosCommand_Heartbeat DataToStruct()
		{
			return BaseData;
		}

		/// <summary>
		/// Writes the clock bytes in the same order the parsing constructor reads them, hour first
		/// and day last.
		/// </summary>
		byte[] GetBinary()
		{
			MemoryStream ms = new MemoryStream ();
			BinaryWriter bw = new BinaryWriter (ms);
			
			//write RTC time
			bw.Write (BaseData.RTCHour);
			bw.Write (BaseData.RTCMinute);
			bw.Write (BaseData.RTCSeconds);
			bw.Write (BaseData.RTCYear);
			bw.Write (BaseData.RTCMonth);
			bw.Write (BaseData.RTCDay);
			return ms.ToArray ();
		}

		/// <summary>
		/// The FModemID parameter hides the field of the same name, so the id passed in is the one
		/// written.
		/// </summary>
		public byte[] Get_Heartbeat(UInt16 TransactionID,UInt64 FModemID)
		{
			MemoryStream ms = new MemoryStream ();
			BinaryWriter bw = new BinaryWriter (ms);
			byte[] PosData = GetBinary();
			// Always 6, because GetBinary writes exactly six single bytes.
			UInt16 PosDatalen = (UInt16)PosData.Length;

			bw.Write(TByteArray.GetBytesSequela(TransactionID));
			bw.Write((byte)0x0);
			bw.Write((byte)(EIdType.fvdt_ModemID+1));
			bw.Write(TByteArray.GetBytesSequela(FModemID));
			bw.Write(TByteArray.GetBytesSequela((UInt16)EMessage_ID.Heartbeat));
			bw.Write(TByteArray.GetBytesSequela(PosDatalen));
			//write heartbeat data
			bw.Write(PosData);

			return ms.ToArray ();
		}
	}
}
