/*
 * Base for each protocol's message info: it keeps the raw message bytes and their connection type,
 * both readable and replaceable through properties.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
    public abstract class TMsgInfo
    {
        protected EMsgConnectionType FConnectionType;
        protected byte[] Fmsg;

        public EMsgConnectionType ConnectionType
        {
            get { return FConnectionType; }
            set { FConnectionType = value; }
        }

        public byte[] msg
        {
            get { return Fmsg; }
            set { Fmsg = value; }
        }
    }
}
