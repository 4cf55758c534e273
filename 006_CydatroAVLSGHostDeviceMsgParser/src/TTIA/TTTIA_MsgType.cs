/*
 * Wraps an EMsgType so that the shared TMsgType returned by GetMsgType can carry this protocol's
 * message type.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public class TTTIA_MsgType:TMsgType
    {
        private EMsgType FTTIAMsgType;

        public TTTIA_MsgType(EMsgType type)
            : base()
        {
            this.FTTIAMsgType = type;
        }

        public EMsgType TTIAMsgType
        {
            get { return FTTIAMsgType; }
        }
    }
}
