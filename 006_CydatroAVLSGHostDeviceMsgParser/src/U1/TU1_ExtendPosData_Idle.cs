/*
 * Reads the idle-duration field of an extended position message. Binary tcp and udp bodies give it
 * from their leading bytes, and sms and console text gives it from the sixteenth comma-separated
 * value. A second constructor wraps an existing struct, and GetBinary writes the field back out.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== Idle  ======
	public class TU1_ExtendPosData_Idle : TU1_ExtendPosData
	{
		private  SU1_ExtPositionMsg_Idle BaseData;

       
        public TU1_ExtendPosData_Idle(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
		{
            type = ExtendPosDataType.Idle;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                  {

                    // Only the first DataLength bytes of the body are taken, and the duration is
                    // read from their start.
                    byte[] TempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    
                    //3.1	Idle Duration:2byte
                    BaseData.IdleDuration = TByteArray.UInt16ConvertSequela(ref TempData);
                   
                  }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    {
                        string lsMessage = Encoding.Unicode.GetString(bodyData);
                        List<string> CommandArray = TByteArray.divideSring(lsMessage, ",");

                        // Index 15 is the sixteenth value, so at least 16 values are needed. A
                        // value of "300" there gives 300, and fewer values leave the duration at
                        // 0.
                        if (CommandArray.Count > 15)
                        {
                            BaseData.IdleDuration = UInt16.Parse(CommandArray[15]);
                          
                        }
                        
                    }
                    break;
            }
		}
        public TU1_ExtendPosData_Idle(SU1_ExtPositionMsg_Idle PowerAlert)
        {
            type = ExtendPosDataType.Idle;
            BaseData = PowerAlert;
        }
		public override string DataToString()
		{
			return BaseData.DataToString();
		}
		public SU1_ExtPositionMsg_Idle DataToStruct()
		{
			return BaseData;
		}

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream TempStream = new System.IO.MemoryStream();
            System.IO.BinaryWriter TempBW = new System.IO.BinaryWriter(TempStream);

            // BinaryWriter writes in little-endian order at the field's declared width.
            TempBW.Write(BaseData.IdleDuration);
           
            return TempStream.ToArray();
        }

	}
	#endregion
}
