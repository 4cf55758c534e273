/*
 * Holds the U1 message type given at construction and exposes it read-only through U1MsgType. The
 * parser switches on this value to choose how to build and size each message.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// U1消息类型
    /// </summary>
    public class TU1_MsgType : TMsgType
    {
        private EMsgType FU1MsgType;
        /// <summary>
        /// U1 报文类型初始化
        /// </summary>
        public TU1_MsgType(EMsgType type)
        {
            this.FU1MsgType = type;
        }

        /// <summary>
        /// U1的报文类型
        /// </summary>
        public EMsgType U1MsgType
        {
            get { return this.FU1MsgType; }
        }
    }
}
