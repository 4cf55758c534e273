/*
 * Classifies incoming EV6 data and wraps device replies. GetInstance returns a GPRS header parser
 * for TCP or UDP data and null for any other connection type. That parser labels the data from its
 * first CRLF-delimited frame as a position report or a response, and GetMsgType hands the label on
 * as a TEV6_MsgType. TEV6_ATResponseMsg keeps a response's raw bytes together with its message
 * info.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.EV6
{
    public abstract class TEV6_Header
    {
        protected EHeadeType FHeadeType;
        public abstract int GetHeadSize();

        // °±¥Ñ Header ż≥≥Ľ
        public static TEV6_Header GetInstance(byte[] data, EMsgConnectionType ConnectionType)
        {
            switch (ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    return new TEV6_GPRSHeader(data);

                default: return null;
            }
        }


        public abstract TMsgType GetMsgType();

        public EHeadeType HeadeType
        {
            get { return FHeadeType; }
        }
    }

    public class TEV6_GPRSHeader : TEV6_Header
    {

        private EMsgType FMsgType;

        public override int GetHeadSize()
        {
            return 0;
        }
        // ≥Ľ®”°…Ý¨˛

        public override TMsgType GetMsgType()
        {
            return new TEV6_MsgType(FMsgType);
        }

        public TEV6_GPRSHeader(byte[] msg)
        {
            FMsgType = EMsgType.none;
            // Initial
            FHeadeType = EHeadeType.EV6_GPRS;

            // Works on a copy because divideStringBin receives the array by ref and may replace or
            // change it, while the caller's msg stays as it was.
            byte[] bmsg = new byte[msg.Length];
            msg.CopyTo(bmsg, 0);

            byte[] splitTag = { 0x0d, 0x0a };
            List<byte[]> dataFrames= TByteArray.divideStringBin(ref bmsg, splitTag);
            if (dataFrames.Count > 0) bmsg = dataFrames[0];
            // 0x24 is ASCII '$', so text starting "$," is a position report, and any other first
            // byte, such as the 'O' of "OK", marks a response.
            if (bmsg[0] == 0x24) FMsgType = EMsgType.EV6_PositionMsg;
            else FMsgType = EMsgType.EV6_ResponseMsg;
        }
    }

    public class TEV6_ATResponseMsg : TBaseMsg
    {
        private byte[] FText;

        public override String DataToString()
        {
            return TByteArray.ConvertToString(FText);
        }


        public byte[] Text
        {
            get { return FText; }
        }

        public TEV6_ATResponseMsg(TEV6_MsgInfo msginfo, byte[] data)
        {
            MsgInfo = msginfo;
            FText = data;
        }
    }
}
