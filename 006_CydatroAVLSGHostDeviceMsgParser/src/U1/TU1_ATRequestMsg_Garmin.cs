/*
 * Wraps raw Garmin bytes for sending to a device in one of two forms. ToATCommand gives an
 * "AT$SNDGA=" command followed by the bytes as hex text. ToBinary gives that prefix, encoded with
 * the given encoding, followed by the raw bytes.
 */
using System;
using System.IO;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== AT Request Message - Garmin Data ======
	public class TU1_ATRequestMsg_Garmin : TU1_ATRequestMsg
	{
		private byte[] FGarminData;

		public TU1_ATRequestMsg_Garmin(byte[] GarminData)
		{
			FGarminData = GarminData;
			CommandType  = ECommandType.U1_Garmin;
		}
		public override string DataToString()
		{
			string sout= "";
			sout += TByteArray.ConverBytesToHex(FGarminData);
			return sout;
		}
		public override string ToATCommand()
		{
			return "AT$SNDGA=" + TByteArray.ConverBytesToHex(FGarminData);
		}


        public override byte[] ToBinary(System.Text.Encoding TextEncoding)
        {
            System.IO.MemoryStream TempStream = new System.IO.MemoryStream();
            System.IO.BinaryWriter TempBW = new System.IO.BinaryWriter(TempStream);


            // With ASCII the 9-character prefix takes 9 bytes, so 4 data bytes give a 13-byte
            // result.
            Byte[] TempByte = TextEncoding.GetBytes("AT$SNDGA=");

           
            TempBW.Write(TempByte);
            TempBW.Write(FGarminData);
            return TempStream.ToArray();
        }
	}
	#endregion
}
