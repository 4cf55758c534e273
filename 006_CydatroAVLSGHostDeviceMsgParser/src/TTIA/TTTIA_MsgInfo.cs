/*
 * Pairs a raw frame with its decoded header and its connection type. It is built either from
 * received bytes, which are parsed into a header, or from a header, whose 20 serialized bytes
 * become the frame.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public class TTTIA_MsgInfo : TMsgInfo
    {
        private TTTIA_Header FHeaderData;

        public TTTIA_MsgInfo()
            : base()
        {
        }

        public TTTIA_MsgInfo(TTTIA_Header aHeader, EMsgConnectionType ConnectionType)
            : base()
        {
            FConnectionType = ConnectionType;
            FHeaderData = aHeader;
            Fmsg = aHeader.DataToBytes();
        }

        public TTTIA_MsgInfo(byte[] data, EMsgConnectionType ConnectionType)
            : base()
        {
            // Stores the array reference itself, not a copy; the parser hands in its own copy of
            // the input.
            Fmsg = data;
            FConnectionType = ConnectionType;
            FHeaderData = new TTTIA_Header(data);
        }

        public TTTIA_Header Header
        {
            get { return FHeaderData; }
        }
    }
}
