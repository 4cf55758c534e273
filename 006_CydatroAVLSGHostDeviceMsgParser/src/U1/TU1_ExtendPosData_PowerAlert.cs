/*
 * Reads the main and backup-battery voltages of a power alert in an extended position message.
 * Binary tcp and udp bodies supply them as two UInt16 reads in that order, and sms and console
 * text supplies them as the sixteenth and seventeenth comma-separated values. A second constructor
 * wraps an existing struct, and GetBinary writes both values back out.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== Power Alert  ======
	public class TU1_ExtendPosData_PowerAlert : TU1_ExtendPosData
	{
		private  SU1_ExtPositionMsg_PowerAlert BaseData;

        public TU1_ExtendPosData_PowerAlert(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
		{
            type = ExtendPosDataType.PowerAlert;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                  {

                    // The body is cut to its first DataLength bytes. The main voltage is read
                    // before the battery voltage, so swapping the two reads would swap the fields.
                    byte[] TempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    
                    //1.1	Main Voltage:2byte
                    BaseData.MainVoltage = TByteArray.UInt16ConvertSequela(ref TempData);
                    //1.2	Backup Battery Voltage:2byte
                    BaseData.BatteryVoltage = TByteArray.UInt16ConvertSequela(ref TempData);
                  }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    {
                        string lsMessage = Encoding.Unicode.GetString(bodyData);
                        List<string> CommandArray = TByteArray.divideSring(lsMessage, ",");

                        // At least 17 values are needed. With "1250" at index 15 and "410" at
                        // index 16, MainVoltage is 1250 and BatteryVoltage is 410. UInt16.Parse
                        // rejects negative values and values above 65535.
                        if (CommandArray.Count > 16)
                        {
                            BaseData.MainVoltage = UInt16.Parse(CommandArray[15]);
                            BaseData.BatteryVoltage = UInt16.Parse(CommandArray[16]);
                          
                        }
                        
                    }
                    break;
            }
		}
        public TU1_ExtendPosData_PowerAlert(SU1_ExtPositionMsg_PowerAlert PowerAlert)
        {
            type = ExtendPosDataType.PowerAlert;
            BaseData = PowerAlert;
        }
		public override string DataToString()
		{
			return BaseData.DataToString();
		}
		public SU1_ExtPositionMsg_PowerAlert DataToStruct()
		{
			return BaseData;
		}

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream TempStream = new System.IO.MemoryStream();
            System.IO.BinaryWriter TempBW = new System.IO.BinaryWriter(TempStream);

            // BinaryWriter writes little-endian values at the fields' declared width, main voltage
            // first.
            TempBW.Write(BaseData.MainVoltage);
            TempBW.Write(BaseData.BatteryVoltage);

            return TempStream.ToArray();
        }

	}
	#endregion
}
