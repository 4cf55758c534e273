/*
 * Holds a raw EV6 message with its connection type and the header that TEV6_Header.GetInstance
 * builds from the same bytes at construction.
 */
using Cydatro.AVLS.GHost.Utility;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.EV6
{
    public class TEV6_MsgInfo : TMsgInfo
    {
        private TEV6_Header FHeaderData;

        public TEV6_MsgInfo(byte[] data, EMsgConnectionType ConnectionType)
            : base()
        {
            Fmsg = data;
            FConnectionType = ConnectionType;
            FHeaderData = TEV6_Header.GetInstance(data, FConnectionType);
        }

        public TEV6_Header Header
        {
            get { return FHeaderData; }
        }
    }
}
