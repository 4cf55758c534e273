/*
 * Parses one packet of a camera image from a tcp or udp message. The message gives modem and
 * message ids, the camera id, the total length, the packet number and the packet length, then the
 * payload and a one-byte XOR checksum. A buffer too short for payload plus checksum, or a checksum
 * that does not match, throws an Exception naming the modem, camera and packet. Other connection
 * types leave every field unset.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	public class TU1_PositionMsg_MsgCCD : TU1_PositionMsg
	{
		private SU1_PosCommand_CCD BaseData;

		#region construction		

		public TU1_PositionMsg_MsgCCD (TU1_MsgInfo msginfo,byte[]bodyData)
		{
			FPosMsgType =  EPositionMsg_MsgType.CCDMsg;
			switch(msginfo.ConnectionType)
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
					MsgInfo = msginfo;
					// The payload loop below reads bodyData from index 0, so these ref reads must
					// leave bodyData starting at the payload. Their order fixes the header layout.
					FModemID = TByteArray.UInt64ConvertSequela(ref bodyData);
					FMessageID = TByteArray.UInt16ConvertSequela(ref bodyData);
					BaseData.CameraID = TByteArray.ByteConvert(ref bodyData);
					BaseData.TotalDataLength  = TByteArray.UInt16ConvertSequela(ref bodyData);
					BaseData.PackageNumber = TByteArray.UInt16ConvertSequela(ref bodyData);
					BaseData.PackageDataLength = TByteArray.UInt16ConvertSequela(ref bodyData);

					// The +1 covers the checksum byte after the payload, so reading
					// bodyData[PackageDataLength] stays in range.
					if(bodyData == null || bodyData.Length < BaseData.PackageDataLength + 1)
					{
						string strLenTrace = "CCD Image Length Error "+
							"|ModemID |"+FModemID.ToString()+
							" |CameraID |"+BaseData.CameraID.ToString()+
							" |PackageNumber |"+BaseData.PackageNumber.ToString();
						throw new Exception(strLenTrace);
					}

					BaseData.CameraData = new byte[BaseData.PackageDataLength];
					// Example: payload bytes 0x01, 0x02 and 0x04 give 0x01^0x02^0x04 = 0x07, so
					// the byte after them must be 0x07. An empty payload expects 0x00.
					byte crc = 0;
					for(int i=0;i<BaseData.PackageDataLength;i++)
					{
						BaseData.CameraData[i] = bodyData[i];
						crc = (byte)(bodyData[i] ^ crc);			
					}
					// Checksum is the byte right after the payload.
					BaseData.CheckSum = bodyData[BaseData.PackageDataLength];

					if(BaseData.CheckSum != crc)
					{
						string strTrace = "CCD Image CheckSum Error "+
							"|ModemID |"+FModemID.ToString()+
							" |CameraID |"+BaseData.CameraID.ToString()+
							" |PackageNumber |"+BaseData.PackageNumber.ToString();
						throw new Exception(strTrace);
					}
					FDataLength = (UInt16)(18 + BaseData.PackageDataLength);
					break;
			}
		}
		
		#endregion		

		public override string DataToString()
		{
			string str="";
			str += ModemID.ToString() + ",";
			str += MessageID.ToString() + ",";
			str += BaseData.DataToString();
			return str;
		}		

		public SU1_PosCommand_CCD DataToStruct()
		{
			return BaseData;
		}
	}
}
