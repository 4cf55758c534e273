/*
 * Builds the acknowledgement returned for an EV6 position report. MakeBinaryAck formats the text,
 * and the constructor converts it with TByteArray.ConvertToBytes into a TEV6_MsgInfo whose
 * connection type is none.
 */
using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.EV6
{
    public class TEV6_BinaryAck : TBaseMsg
    {
        public TEV6_BinaryAck(String data)            
        {
            byte[] bytes = TByteArray.ConvertToBytes(data);
            MsgInfo = new TEV6_MsgInfo(bytes, EMsgConnectionType.none);
        }

        protected virtual void AnlysisMsgBody(byte[] data)
        {

        }


        public override string DataToString()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public static TEV6_BinaryAck MakeBinaryAck(String Unit_id, DateTime time)
        {
            String content;
            // Each time part is zero-padded to fixed width with 24-hour hours, giving
            // "$,<unit>,<yyyyMMddHHmmss>,#".
            content = "$," + Unit_id + "," + time.ToString("yyyy") + time.ToString("MM") + time.ToString("dd") + time.ToString("HH") + time.ToString("mm") + time.ToString("ss") + ",#";
            return new TEV6_BinaryAck(content);
        }

    }


    
    
}
