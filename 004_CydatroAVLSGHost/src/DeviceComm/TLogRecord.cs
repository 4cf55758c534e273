/*
 * Holds one block of raw bytes, either taken as given or converted from a string by TByteArray,
 * and renders it back as text or as hexadecimal through the same helper.
 */
using System;
using Cydatro.AVLS.GHost.DeviceMsgParser;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceComm
{
    public class TLogRecord
    {
        private DateTime FRecodeTime;
        private byte[] RawData;

        public TLogRecord(byte[] data)
        {
            // Keeps the caller's array reference, so later changes to that array show up in both
            // renderings.
            RawData = data;
        }
        public TLogRecord(String data)
        {
            RawData =  TByteArray.ConvertToBytes(data);
        }

        public String DataToString()
        {
            String dataStr = TByteArray.ConvertToString(RawData);
            return dataStr;
        }
       
        public String DataToHex()
        {
            return TByteArray.ConverBytesToHex(RawData);
        }
    }
}
