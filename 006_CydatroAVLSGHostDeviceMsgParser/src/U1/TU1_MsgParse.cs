/*
 * Splits raw U1 device data into message objects. AnalysisMsg copies the input and loops. In each
 * pass AnalysisMsgSingle reads the header, picks a builder by message type and parses one message.
 * AnalysisMsg then works out how many bytes that message used from the header size and DataLength,
 * cuts them off the front and continues. SMS and console input yields at most one message, and
 * parsing stops at the first input that cannot be built. GetCommandType maps AT command keywords
 * to ECommandType by their position in DU1_CommandList.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// U1消息解析类
    /// </summary>
    public class TU1_MsgParse : TMsgParse
    {
        /// <summary>
        /// AT命令列表（U1使用）
        /// </summary>
        public static string[] DU1_CommandList =
        {
		    "",//0
		    "MODID",
		    "HOSTS",
		    "GPRSEN",
		    "IPTYPE",//4
		    "",
		    "",
		    "",
		    "NETCFG",
		    "",      //9
		    "HB",   //10
		    "",
		    "",
		    "",
		    "SMSDST",//14
		    "",//15
		    "",//16
		    "",
		    "",
		    "",
		    "",    //20
		    "",    //21
		    "",    //22
		    "",    //23
		    "",    //24
		    "",    //25
		    "",    //26
		    "",    //27
		    "PDSR",    //28
		    "GETPDS",    //29
		    "",    //30
		    "",    //31
		    "",    //32
		    "",    //33
		    "",    //34
		    "",    //35
		    "",    //36
		    "",    //37
		    "",    //38
		    "",    //39
		    "",    //40
		    "",    //41
		    "",    //42
		    "",    //43
		    "",    //44
		    "GF", //45   //0X2D
		    "GFEN",   //0X2E
		    "",    //47
		    "",    //48
		    "",    //49
		    "",    //50
		    "",    //51
		    "",    //52
		    "",    //53
		    "",    //54
		    "",    //55
		    "",    //56
		    "",    //57
		    "",    //58
		    "",    //59
		    "",    //60
		    "",   //61
		    "",   //62
		    "",   //63
		    "",    //64
		    "GETCAM",   //65
		    "",   //66
		    "", //67
		    "APN",     //68
		    "FORMAT", //69
		    "SCHED", //70
		    "PWRM", //71
		    "OBDMODE", //72
		    "OBDRPT", //73
		    "IGN", //74
		    "IGNEN", //75
		    "OBDGDTC", //76
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    "",
		    ""
	    };

        /// <summary>
        /// 初始化报文解析
        /// </summary>
        public TU1_MsgParse()
        {
            // Marks this parser as the U1 parser through the base class field FMsgParserType.
            FMsgParserType = EMsgParserType.MsgParser_U1;
        }

        /// <summary>
        /// 解析数据传入报文类型对象中
        /// </summary>
        public override TBaseMsg[] AnalysisMsg(byte[] data, EMsgConnectionType ConnectionType)
        {
            List<TBaseMsg> MsgList = new List<TBaseMsg>();
            // Working on a copy lets the loop cut consumed bytes without touching the caller's
            // array.
            byte[] SourceData = new byte[data.Length];
            data.CopyTo(SourceData, 0);

            // The loop ends only when SourceData is empty or a branch returns, so every branch
            // either cuts bytes from SourceData by ref or replaces it with an empty array.
            while (SourceData.Length > 0)
            {
                TBaseMsg BaseMsg = null;
                BaseMsg = this.AnalysisMsgSingle(SourceData, ConnectionType);
                // A null result comes from an unknown message type or connection type. It ends
                // parsing, returns what was found so far and drops the remaining bytes.
                if (BaseMsg == null) return MsgList.ToArray();              //不能成功解析再解析没有意义


                //分离提取出合法数据的报文
                switch (ConnectionType)
                {
                    case EMsgConnectionType.sms:
                    case EMsgConnectionType.console:
                        // The first message is returned at once, so any bytes after it are not
                        // parsed.
                        MsgList.Add(BaseMsg);
                        return MsgList.ToArray();

                    default:
                        // The header's message type, not the object's class, decides how many
                        // bytes this message used.
                        TU1_Header u1header = ((TU1_MsgInfo)BaseMsg.MsgInfo).Header;
                        TU1_MsgType type = (TU1_MsgType)u1header.GetMsgType();
                        int iHeader_MsgBodyLength = 0;
                        byte[] msgData;
                        switch (type.U1MsgType)
                        {
                            case EMsgType.U1_PositionMsg:
                                iHeader_MsgBodyLength = 0;
                                switch (((TU1_PositionMsg)BaseMsg).PosMsgType)
                                {
                                    case EPositionMsg_MsgType.CCDMsg:
                                        // CCD messages use DataLength plus the GPRS header size;
                                        // GPS messages also add PositionHeadSize. A GPS message
                                        // with DataLength 40 consumes 40 + HeadSize +
                                        // PositionHeadSize bytes.
                                        iHeader_MsgBodyLength = ((TU1_PositionMsg_MsgCCD)BaseMsg).DataLength + TU1_Header_GPRS.HeadSize;
                                        break;
                                    case EPositionMsg_MsgType.GPSMsg:
                                        iHeader_MsgBodyLength = ((TU1_PositionMsg)BaseMsg).DataLength + TU1_Header_GPRS.HeadSize + TU1_PositionMsg_GPS.PositionHeadSize;
                                        break;
                                }
                                // A position message of any other kind leaves the length at 0, and
                                // the whole remaining input is then taken as this message.
                                if (iHeader_MsgBodyLength == 0) iHeader_MsgBodyLength = SourceData.Length;

                                msgData = TByteArray.CutBytes(ref SourceData, 0, iHeader_MsgBodyLength);
                                MsgList.Add(BaseMsg);
                                break;
                            case EMsgType.U1_ResponseMsg:
                                // The two extra bytes follow the body: for DataLength 20, HeadSize
                                // + 22 bytes are cut.
                                iHeader_MsgBodyLength = TU1_Header_GPRS.HeadSize + ((TU1_ATResponseMsg)BaseMsg).DataLength + 2;   //报文组织成AVLS的形式，包括包校验和回车换行
                                if (iHeader_MsgBodyLength == 0) iHeader_MsgBodyLength = SourceData.Length;

                                msgData = TByteArray.CutBytes(ref SourceData, 0, iHeader_MsgBodyLength);
                                MsgList.Add(BaseMsg);
                                break;
                            case EMsgType.U1_TextMsg:
                                iHeader_MsgBodyLength = TU1_Header_GPRS.HeadSize + ((TU1_TextMsg)BaseMsg).DataLength + 2;   //报文组织成AVLS的形式，包括包校验和回车换行
                                if (iHeader_MsgBodyLength == 0) iHeader_MsgBodyLength = SourceData.Length;

                                msgData = TByteArray.CutBytes(ref SourceData, 0, iHeader_MsgBodyLength);
                                MsgList.Add(BaseMsg);
                                break;

                            case EMsgType.U1_Garmin:
                                iHeader_MsgBodyLength = TU1_Header_GPRS.HeadSize + ((TU1_Garmin)BaseMsg).DataLength + 2;   //报文组织成AVLS的形式，包括包校验和回车换行
                                if (iHeader_MsgBodyLength == 0) iHeader_MsgBodyLength = SourceData.Length;

                                msgData = TByteArray.CutBytes(ref SourceData, 0, iHeader_MsgBodyLength);
                                MsgList.Add(BaseMsg);
                                break;
                            default:
                                // Request, error response and acknowledgement messages have no
                                // length rule here. They are added, and then the loop ends,
                                // discarding any later bytes.
                                MsgList.Add(BaseMsg);
                                SourceData = new byte[0];
                                break;
                        }

                        break;
                }
            }

            return MsgList.ToArray();
        }

        /// <summary>
        /// 提取单个的数据报文
        /// </summary>
        private TBaseMsg AnalysisMsgSingle(byte[] data, EMsgConnectionType ConnectionType)
        {
            TU1_MsgInfo MsgInfo = new TU1_MsgInfo(data, ConnectionType);            //解析出报文的报头
            byte[] BodyData = new byte[0];
            // The body is everything after the header, using the size the header reports. On
            // TCP/UDP it can still contain later messages, which AnalysisMsg separates by cutting
            // the computed length.
            BodyData = TByteArray.GetBytes(data, MsgInfo.Header.GetHeadSize(), data.Length - MsgInfo.Header.GetHeadSize());
            //报文体的数据
            //处理报文的业务数据
            TU1_MsgType type = (TU1_MsgType)MsgInfo.Header.GetMsgType();

            switch (type.U1MsgType)
            {
                case EMsgType.U1_RequestMsg:
                    // Each message type has its own builder, and text messages also receive the
                    // parser's FTextEncoding.
                    return TU1_ATRequestCommand.MakeATRequestCommand(MsgInfo, BodyData);

                case EMsgType.U1_ResponseMsg:
                    return TU1_ATResponseMsg.MakeResponseMsg(MsgInfo, BodyData);

                case EMsgType.U1_PositionMsg:
                    return TU1_PositionMsg.MakePositionMsg(MsgInfo, BodyData);

                case EMsgType.U1_TextMsg:
                    return new TU1_TextMsg(MsgInfo, BodyData, FTextEncoding);

                case EMsgType.U1_ErrorResponse:
                    return new TU1_ErrorResponse_Message(MsgInfo, BodyData);

                case EMsgType.U1_Acknowledgement:
                    return new TU1_Acknowledgement(MsgInfo, BodyData);

                case EMsgType.U1_Garmin:
                    return new TU1_Garmin(MsgInfo, BodyData);
            }
            // Any other message type returns null, which ends AnalysisMsg's loop.
            return null;
        }

        /// <summary>
        /// 指令类型切换
        /// </summary>
        /// <param name="comstr">指令关键字</param>
        /// <returns>指令类别</returns>
        public static ECommandType GetCommandType(string comstr)
        {
            // A linear scan compares the upper-cased key with each entry, and the index of the
            // first match selects the type. An empty key matches blank entry 0 and returns
            // FreeCommand. Listed keys with no case of their own, such as "IGN" and "IGNEN", also
            // return FreeCommand. none is returned only for a non-empty key missing from the
            // table.
            for (int i = 0; i <= DU1_CommandList.Length - 1; i++)
            {
                if (DU1_CommandList[i].CompareTo(comstr.ToUpper()) == 0)
                {
                    switch (i)
                    {
                        case 1:
                            return ECommandType.U1_ModemID;
                        case 2:
                            return ECommandType.U1_Hosts;
                        case 3:
                            return ECommandType.U1_GPRSEN;
                        case 4:
                            return ECommandType.U1_IPType;
                        case 8:
                            return ECommandType.U1_NetConfig;
                        case 10:
                            return ECommandType.U1_HeartBeat;
                        case 14:
                            return ECommandType.U1_SMSDST;
                        case 28:
                            return ECommandType.U1_PDSR;
                        case 29:
                            return ECommandType.U1_Getpds;

                        case 45:
                            return ECommandType.U1_GF;
                        case 46:
                            return ECommandType.U1_GFEN;
                        case 65:
                            return ECommandType.U1_GetCAM;
                        case 67:
                            return ECommandType.U1_Fuel;
                        case 68:
                            return ECommandType.U1_APN;
                        case 69:
                            return ECommandType.U1_FormatType;
                        case 70:
                            return ECommandType.U1_SCHED;
                        case 71:
                            return ECommandType.U1_PWRM;
                        case 72:
                            return ECommandType.U1_OBDMODE;
                        case 73:
                            return ECommandType.U1_OBDRPT;
                        case 76:
                            return ECommandType.U1_OBDGDTC;

                        default:
                            return ECommandType.FreeCommand;
                    }
                }
            }
            return ECommandType.none;
        }

    }
}
