/*
 * Turns one received frame into at most one protocol message. AnalysisMsg works on a copy of the
 * input and decodes the 20-byte header. It takes every byte after the header as the body and picks
 * the message class from the header's message ID. Message types with no handler give an empty
 * result.
 */
using System;

using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public class TTTIA_MsgParse : TMsgParse
    {
        public TTTIA_MsgParse():base()
        {
            FMsgParserType = EMsgParserType.MsgParser_TTIA;
        }

        public override TBaseMsg[]  AnalysisMsg(byte[] data, EMsgConnectionType ConnectionType)
        {
            // Parsed messages keep references into this copy, so later changes to the caller's
            // buffer do not reach them.
            byte[] p_data = new byte[data.Length];
            data.CopyTo(p_data, 0);
            TBaseMsg MsgResult = null;
            MsgResult = AnalysisMsgSingle(p_data, ConnectionType);
            if (MsgResult != null)
            {
             
                return new TBaseMsg[1]{MsgResult};
            }
            else
                return new TBaseMsg[0];
        }

        private TBaseMsg AnalysisMsgSingle(byte[] data, EMsgConnectionType ConnectionType)
        {
            TTTIA_MsgInfo MsgInfoData = new TTTIA_MsgInfo(data, ConnectionType);
            // The body runs from offset 20 to the end of the data; FLen is not used to size it. A
            // 112-byte Register frame gives a 92-byte body.
            byte[] BodyData = TByteArray.GetBytes(data, MsgInfoData.Header.DataLength, data.Length - MsgInfoData.Header.DataLength);

            TTTIA_MsgType MsgType = (TTTIA_MsgType)MsgInfoData.Header.GetMsgType();
            switch (MsgType.TTIAMsgType)
            {
                case EMsgType.TTIA_Register:
                    return new TTTIA_Register(MsgInfoData, BodyData);
                case EMsgType.TTIA_RegularReport:
                    return new TTTIA_RegularReport(MsgInfoData, BodyData);
                case EMsgType.TTIA_ModifyPath:
                    return new TTTIA_ModifyPath(MsgInfoData,BodyData);
                case EMsgType.TTIA_Shutdown:
                    return new TTTIA_Shutdown(MsgInfoData, BodyData);
                case EMsgType.TTIA_ErrorReport:
                    return new TTTIA_ErrorReport(MsgInfoData, BodyData);
                case EMsgType.TTIA_ErrorReportBack:
                    return new TTTIA_NormalReportBack(MsgInfoData);
                case EMsgType.TTIA_Event:
                    return new TTTIA_Event(MsgInfoData,BodyData);
                // These acknowledgement IDs fall through to default and return null, which
                // AnalysisMsg turns into an empty array.
                case EMsgType.TTIA_RegisterBack:
                case EMsgType.TTIA_ModifyPathBack:
                case EMsgType.TTIA_EventBack:
                    
                default:
                    return null;
            }
        }
    }
}
