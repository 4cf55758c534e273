/*
 * Reads the three signed axis values of an impact alert in an extended position message. Binary
 * tcp and udp bodies supply them as three consecutive bytes, and sms and console text supplies
 * them as the sixteenth to eighteenth comma-separated values. A second constructor wraps an
 * existing struct, and GetBinary writes the axes back out in X, Y, Z order.
 */
using System.IO;
using System.Text;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	#region ====== Impact Detected Alert ======


    public class TU1_ExtendPosData_ImpactDetectedAlert : TU1_ExtendPosData
    {

        private SU1_ExtPositionMsg_ImpactDetectedAlert BaseData;

        public TU1_ExtendPosData_ImpactDetectedAlert(TU1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        { 
            type = ExtendPosDataType.ImpactDetectedAlert;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {


                        byte[] TempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                        // A body shorter than three bytes after trimming to DataLength leaves all
                        // three axes at 0, and any extra bytes are ignored.
                        if (TempData.Length >= 3)
                        {
                            //2.1	X-Asis:1byte
                            BaseData.XAsis = TByteArray.SbyteConvert(ref TempData);
                            //2.2	Y-Asis:1byte
                            BaseData.YAsis = TByteArray.SbyteConvert(ref TempData);
                            //2.3	Z-Asis:1byte
                            BaseData.ZAsis = TByteArray.SbyteConvert(ref TempData);
                           
                        }
                    }
                    break;
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                    {
                        string lsMessage = Encoding.Unicode.GetString(bodyData);
                        List<string> CommandArray = TByteArray.divideSring(lsMessage, ",");

                        // More than 17 values means indexes 15 to 17 exist. With "-3", "12" and
                        // "0" there, X is -3, Y is 12 and Z is 0.
                        if (CommandArray.Count > 17)
                        {
                            // sbyte.Parse accepts -128 to 127; text outside that range throws
                            // OverflowException.
                            BaseData.XAsis =sbyte.Parse(CommandArray[15]);
                            BaseData.YAsis = sbyte.Parse(CommandArray[16]);
                            BaseData.ZAsis = sbyte.Parse(CommandArray[17]);
                            
                        }

                    }
                    break;
            }
        }
        public TU1_ExtendPosData_ImpactDetectedAlert(SU1_ExtPositionMsg_ImpactDetectedAlert ImpactDetectedAlert)
        {
            type = ExtendPosDataType.ImpactDetectedAlert;
            BaseData = ImpactDetectedAlert;
        }
        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        public SU1_ExtPositionMsg_ImpactDetectedAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            System.IO.MemoryStream TempStream = new System.IO.MemoryStream();
            System.IO.BinaryWriter TempBW = new System.IO.BinaryWriter(TempStream);

            // BinaryWriter writes each axis at its field's declared width, which is one byte for
            // an sbyte.
            TempBW.Write(BaseData.XAsis);
            TempBW.Write(BaseData.YAsis);
            TempBW.Write(BaseData.ZAsis);

            return TempStream.ToArray();
        }
    }


    #endregion
}
