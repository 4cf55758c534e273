/*
 * Wraps a finished camera image. For tcp or udp connections it stores the modem, message and
 * camera ids and copies the whole stream buffer into BaseData.Image. Other connection types leave
 * these unset.
 */
using System;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	public class TU1_PositionMsg_MsgCCDComplete : TU1_PositionMsg
	{
		private SU1_PosCommand_CCDOutput BaseData;

		#region construction		

		public TU1_PositionMsg_MsgCCDComplete (TMsgInfo msginfo,UInt64 ModemID,UInt16 MessageID,byte CamerID,MemoryStream CCDbuf)
		{
			FPosMsgType =  EPositionMsg_MsgType.CCDMsg;
			switch(msginfo.ConnectionType)
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
					MsgInfo = msginfo;
					FModemID = ModemID;
					FMessageID = MessageID;
					BaseData.CameraID = CamerID;
					BaseData.Image = CCDbuf.ToArray();
					break;
			}		
		}
		
		#endregion		

		/// <summary>
		/// Gives the modem id, the message id and then the image data's own text, separated by
		/// commas.
		/// </summary>
		public override string DataToString()
		{
			string str="";
			str += ModemID.ToString() + ",";
			str += MessageID.ToString() + ",";
			str += BaseData.DataToString();
			return str;
		}		

		public SU1_PosCommand_CCDOutput DataToStruct()
		{
			return BaseData;
		}
	}
}
