/*
 * Adds one extension block to the GPS position message, built from the bytes after the position
 * body. The base parse runs first and sets FDataLength, and the block gets whatever exceeds
 * PositionBodySize. Text and struct output each give the base result first and then the block's,
 * if there is a block. Import restores the block from a struct.
 */
using System.IO;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	public class TU1_PositionMsg_J1939_OBDJAD : TU1_PositionMsg_GPS
	{
		private  TU1_ExtendPosData_J1939_OBDJAD BaseData;

		/// <summary>
		/// Leaves BaseData null so that Import can fill the instance without any parsing.
		/// </summary>
		public TU1_PositionMsg_J1939_OBDJAD()
		{
		}


		public TU1_PositionMsg_J1939_OBDJAD(TU1_MsgInfo msginfo, byte[] bodyData)
		{
			paser(msginfo,ref bodyData);
		}

		protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
		{
			base.paser (msginfo,ref bodyData);
			// Example: with FDataLength 40 and PositionBodySize 30, the block gets 10 bytes. It
			// reads them from bodyData as the ref base parse leaves it.
			int iExDataLength = FDataLength - TU1_PositionMsg_GPS.PositionBodySize ;
			// If there are too few bytes, BaseData stays null, and DataToString then adds neither
			// the comma nor any extension text.
			if( bodyData.Length >= iExDataLength )
				BaseData = new TU1_ExtendPosData_J1939_OBDJAD(msginfo,bodyData,iExDataLength);
		}

		public override string DataToString()
		{
			StringBuilder sb = new StringBuilder(256);
			sb.Append(base.DataToString());
			if( BaseData != null)
			{
				sb.Append(",");
				sb.Append(BaseData.DataToString());
			}
			return sb.ToString();
		}
		
		#region TU1_PositionMsg_J1939_OBDJAD members	
		public override SU1_PositionMsg DataToStruct()
		{
			SU1_PositionMsg result = base.DataToStruct ();
			result.ExtendPosData = BaseData;
			return result;
		}
		
		public override void Import(SU1_PositionMsg PosData)
		{
			base.Import (PosData);
			if( PosData.ExtendPosData != null)
			{
				// The cast throws InvalidCastException if the struct holds an extension of another
				// type.
				BaseData = (TU1_ExtendPosData_J1939_OBDJAD)PosData.ExtendPosData;
			}
		}
		
		/// <summary>
		/// Output is position bytes then extension bytes, matching the order paser reads them;
		/// the extension bytes only when BaseData is set.
		/// </summary>
		public override byte[] GetBinary()
		{
			MemoryStream ms = new MemoryStream ();
			BinaryWriter bw = new BinaryWriter (ms);
			
			//write position data
			bw.Write (base.GetBinary());
			//write extend data
			if( BaseData != null)
				bw.Write (BaseData.GetBinary());
			return ms.ToArray ();
		}
	
    #endregion
		
		
	}
}
