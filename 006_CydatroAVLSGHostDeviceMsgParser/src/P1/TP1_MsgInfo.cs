/*
 * Wraps a received P1 message, keeping its raw bytes and connection type and building the matching
 * header once, at construction.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
	public class TP1_MsgInfo : TMsgInfo
	{
        private TP1_Header FHeaderData;

        public TP1_MsgInfo(byte[] data, EMsgConnectionType ConnectionType)
        {
            this.Fmsg = data;
            FConnectionType = ConnectionType;
            FHeaderData = TP1_Header.GetInstance(data, FConnectionType);
        }

        public TP1_Header Header { get { return FHeaderData; } }
    }
}
