/*
 * Wraps a U1EPA packet: TU1EPA_MsgType carries a message type, and TU1EPA_MsgInfo keeps the bytes
 * and exposes the TU1EPA_Header built from them.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    #region 行動裝置發出之封包結構

    public class TU1EPA_MsgType : TMsgType
    {
        private EMsgType FMsgType = EMsgType.none;

        public TU1EPA_MsgType(EMsgType type)
        {
            FMsgType = type;
        }
        public EMsgType MsgType
        {
            get { return FMsgType; }
        }
    }
    /// <summary>
    /// U1EPA訊息的型別
    /// </summary>

    public class TU1EPA_MsgInfo : TMsgInfo
    {
        private TU1EPA_Header FHeaderData = null;

        public TU1EPA_MsgInfo(byte[] data, EMsgConnectionType ConnectionType)
        {
            Fmsg = data;
            FConnectionType = ConnectionType;

            FHeaderData = new TU1EPA_Header(data, FConnectionType);


            // The header is built from the unfiltered bytes; then, except for acknowledgements, a
            // tcp or udp message is replaced by a Text-mode ASCIIFilter copy.
            if (((TU1EPA_MsgType)FHeaderData.GetMsgType()).MsgType != EMsgType.U1EPA_Acknowledgement)
                switch (ConnectionType)
                {
                    case EMsgConnectionType.tcp:
                    case EMsgConnectionType.udp:
                        Fmsg = TByteArray.ASCIIFilter(data, TByteArray.EFilterMode.Text);
                        break;
                }

        }

        public TU1EPA_Header Header { get { return FHeaderData; } }
    }

    #endregion
}
