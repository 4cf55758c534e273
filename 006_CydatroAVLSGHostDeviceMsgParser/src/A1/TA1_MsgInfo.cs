/*
 * Holds a raw A1 message with its connection type and the header that TA1_Header.GetInstance
 * builds from it, which is null for unhandled types.
 */
using Cydatro.AVLS.GHost.Utility;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    public class TA1_MsgInfo : TMsgInfo
    {
        private TA1_Header FHeaderData;

        public TA1_MsgInfo(byte[] data, EMsgConnectionType ConnectionType)
        {
            Fmsg = data;
            FConnectionType = ConnectionType;
            FHeaderData = TA1_Header.GetInstance(data, FConnectionType);
        }

        public TA1_Header Header
        {
            get { return FHeaderData; }
        }
    }

}
