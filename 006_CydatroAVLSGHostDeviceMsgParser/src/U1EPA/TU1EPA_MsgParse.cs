/*
 * Turns U1EPA device traffic into message objects. AnalysisMsg splits a buffer into frames at CR
 * LF, written as single bytes on tcp and udp and as UTF-16 pairs on sms and console. It hands each
 * frame to AnalysisMsgSingle, which builds a TU1EPA_MsgInfo, reads the message type from its
 * header and calls the matching factory. Frames of other types give null and are dropped.
 * GetCommandType maps a command word to an ECommandType by its index in DU1EPA_CommandList, so
 * each entry's position in that array is part of the mapping.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    public class TU1EPA_MsgParse : TMsgParse
    {
        public TU1EPA_MsgParse()
        {
            // Marks this parser as the U1EPA parser in the base class field.
            FMsgParserType = EMsgParserType.MsgParser_U1EPA;
        }

        /// <summary>
        /// 語法分析單一封包
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        private TBaseMsg AnalysisMsgSingle(byte[] data, EMsgConnectionType ConnectionType)
        {
            // The header, and with it the message type, is parsed here from the raw frame, before
            // any text conversion below.
            TU1EPA_MsgInfo minfo = new TU1EPA_MsgInfo(data, ConnectionType);
            TBaseMsg outobj = null;


            string textdata = "";
            // tcp and udp frames are decoded with the base class FTextEncoding, sms and console
            // frames as UTF-16 little-endian.
            switch (ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    textdata = FTextEncoding.GetString(data);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    textdata = Encoding.Unicode.GetString(data);
                    break;
            }


            TU1EPA_MsgType head = (TU1EPA_MsgType)minfo.Header.GetMsgType();
            byte[] DataBytes;
            // Text messages are turned back into ASCII bytes, with any character outside ASCII
            // becoming '?', and filtered in Text mode; acknowledgements are passed on as the
            // original bytes without decoding.
            if (head.MsgType != EMsgType.U1EPA_Acknowledgement)
            {
                DataBytes = Encoding.ASCII.GetBytes(textdata);
                DataBytes = TByteArray.ASCIIFilter(DataBytes, TByteArray.EFilterMode.Text);
            }
            else
                DataBytes = data;

            // Only these three message types produce an object; any other type returns null, which
            // AnalysisMsg leaves out.
            switch (head.MsgType)
            {
                case EMsgType.U1EPA_ResponseMsg:
                    outobj = TU1EPA_ATResponseMsg.MakeResponseMsg(minfo, DataBytes);
                    break;
                case EMsgType.U1EPA_PositionMsg:
                    outobj = TU1EPA_PositionMsg.MakePositionMsg(minfo, DataBytes);
                    break;
                case EMsgType.U1EPA_Acknowledgement:
                    outobj = TU1EPA_Synch.MakeSynch(minfo, DataBytes);
                    break;
            }
            return outobj;
        }

        /// <summary>
        /// 語法分析
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public override TBaseMsg[] AnalysisMsg(byte[] SourceData, EMsgConnectionType ConnectionType)
        {
            List<TBaseMsg> outputdatas = new List<TBaseMsg>();
            List<byte[]> divide_data = null;

            switch (ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // Leading LF and CR bytes are stripped one at a time, so "\r\n\r\nOK" becomes
                    // "OK", and a buffer made only of such bytes returns an empty array; a 1-byte
                    // buffer skips this step.
                    if (SourceData.Length > 1)
                    {
                        while (SourceData[0] == (byte)0x0A || SourceData[0] == (byte)0x0D)
                        {
                            SourceData = TByteArray.GetBytes(SourceData, 1, SourceData.Length-1);
                            if (SourceData.Length <= 0)
                                return new TBaseMsg[0];
                        }
                    }

                    // Frames end at CR LF; the bytes left in SourceData after the split, a frame
                    // with no terminator, become the last frame instead of being kept for the next
                    // call.
                    divide_data = TByteArray.divideStringBin(ref SourceData, new byte[] { (byte)0x0D, (byte)0x0A });
                    if (SourceData.Length > 0)
                        divide_data.Add(SourceData);

                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // sms and console text is UTF-16 little-endian, so CR LF appears as the four
                    // bytes 0D 00 0A 00.
                    divide_data = TByteArray.divideStringBin(ref SourceData, new byte[] { (byte)0x0D, 0, (byte)0x0A, 0 });
                    if (SourceData.Length > 0)
                        divide_data.Add(SourceData);

                    break;
            }



            // Each frame is parsed on its own; frames that give null are left out, so the result
            // can hold fewer messages than there were frames.
            foreach (byte[] data in divide_data)
            {
                TBaseMsg t = AnalysisMsgSingle(data, ConnectionType);
                if (t != null)
                    outputdatas.Add(t);
            }

            return outputdatas.ToArray();
        }

        /// <summary>
        /// Text of a message body as its transport hands it on: single-byte text on tcp and udp,
        /// UTF-16 on sms and console.
        /// </summary>
        public static string ConvertToString(byte[] data, EMsgConnectionType ConnectionType)
        {
            switch (ConnectionType)
            {
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    return Encoding.Unicode.GetString(data);
                // Every connection type other than sms and console, not just tcp and udp, goes
                // through TByteArray.ConvertToString.
                default:
                    return TByteArray.ConvertToString(data);
            }
        }

        public static ECommandType GetCommandType(string comstr)
        {
            // Scans from index 0 and stops at the first entry equal to the upper-cased word, so
            // that entry's index picks the result: "hb" becomes "HB" at index 10 and gives
            // U1EPA_HeartBeat. comstr must not be null, because ToUpper is called on it, and both
            // ToUpper and CompareTo use the current culture.
            for (int i = 0; i <= DU1EPA_CommandList.Length - 1; i++)
            {
                // A listed word whose index has no case below, such as "IGN" at 74, returns
                // FreeCommand; a word not in the list at all returns none.
                if (DU1EPA_CommandList[i].CompareTo(comstr.ToUpper()) == 0)
                    switch (i)
                    {

                        case 1://"MODID": U1EPA 設定裝置ID
                            return ECommandType.U1EPA_ModemID;
                        case 2://"HOSTS"
                            return ECommandType.U1EPA_Hosts;
                        case 3://"GPRSEN":AT%GPRSEN
                            return ECommandType.U1EPA_GPRSEN;
                        case 4://"IPTYPE":U1EPA 無線資料傳輸模式
                            return ECommandType.U1EPA_IPType;
                        case 8://"NETCFG":
                            return ECommandType.U1EPA_NetConfig;
                        case 10://"HB":U1EPA- 心跳封包時間
                            return ECommandType.U1EPA_HeartBeat;
                        case 14://"SMSDST":公務機號碼
                            return ECommandType.U1EPA_SMSDST;
                        case 28://"PDSR"
                            return ECommandType.U1EPA_PDSR;
                        case 29://"GETPDS"
                            return ECommandType.U1EPA_Getpds;
                        case 45://"GF":D5IP-Policy
                            return ECommandType.U1EPA_GF;
                        case 46://"GFEN":
                            return ECommandType.U1EPA_GFEN;
                        case 65://"GETCAM":
                            return ECommandType.U1EPA_GetCAM;
                        case 67://"Fuel":U1EPA - 要求下傳統計式油耗資料
                            return ECommandType.U1EPA_Fuel;
                        case 68://"APN":AT%APN
                            return ECommandType.U1EPA_APN;
                        case 69://"Format":
                            return ECommandType.U1EPA_FormatType;
                        case 70://"Schedule":U1EPA - 班表
                            return ECommandType.U1EPA_SCHED;
                        case 71://"PWRM":設定進入/解除省電模式
                            return ECommandType.U1EPA_PWRM;
                        case 72://"OBDMODE":AT%OBDMODE
                            return ECommandType.U1EPA_OBDMODE;
                        case 73://"OBDRPT":下傳OBD各項資料週期
                            return ECommandType.U1EPA_OBDRPT;
                        case 76://"OBDGDTC":要求下傳DTCs封包
                            return ECommandType.U1EPA_OBDGDTC;
                        default:
                            return ECommandType.FreeCommand;
                    }

            }
            // Reached only when no entry in the list matched the word.
            return ECommandType.none;
        }


        /// <summary>
        /// MODID: U1EPA Device ID
        /// HOSTS: AT%HOSTS
        /// GPRSEN:AT%GPRSEN
        /// IPTYPE:U1EPA - 無線資料傳輸模式
        /// NETCFG
        /// HB: U1EPA - 心跳封包時間
        /// SMSDST: 公務機號碼
        /// PDSR
        /// GETPDS
        /// GF: D5IP-Policy
        /// GFEN
        /// GETCAM
        /// APN: AT%APN
        /// Format
        /// Schedule: U1EPA - 班表
        /// PWRM: 設定進入/解除省電模式
        /// OBDMODE: AT%OBDMODE
        /// OBDRPT: 下傳OBD各項資料週期
        /// IGN: 檢查驗車模式及警燈排碼的控制
        /// IGNEN: 
        /// OBDGDTC: 要求下傳DTCs封包
        /// </summary>
        public static string[] DU1EPA_CommandList = new string[]
                                                    {//U1EPA command list
                                                    "", //0
                                                    "MODID", //1,MODID: U1EPA Device ID
                                                    "HOSTS", //2,HOSTS: AT%HOSTS
                                                    "GPRSEN",//3,GPRSEN:AT%GPRSEN
                                                    "IPTYPE",//4,IPTYPE:U1EPA - 無線資料傳輸模式
                                                    "","","",
                                                    "NETCFG",//8, NETCFG
                                                    "",    
                                                    "HB",  //10, HB: U1EPA - 心跳封包時間                                                                                                       
                                                    "","","",
                                                    "SMSDST",    //14,SMSDST: 公務機號碼
                                                    "","","","","","","","","","","","","",
                                                    "PDSR", //28,PDSR
                                                    "GETPDS", //29,GETPDS
                                                    "","","","","","","","","","","","","","","",
                                                    "GF", //45,GF: D5IP-Policy
                                                    "GFEN", //46,GFEN
                                                    "","","","","","","","","",
                                                    "","","","","","","","","",
                                                    "GETCAM",//65, GETCAM     
                                                    "",    
                                                    "",  //67                                                 
                                                    "APN", //68,APN: AT%APN
                                                    "FORMAT",//69,Format
                                                    "SCHED",//70,Schedule: U1EPA - 班表
                                                    "PWRM",//71,PWRM: 設定進入/解除省電模式,
                                                    "OBDMODE",//72,OBDMODE: AT%OBDMODE,
                                                    "OBDRPT",//73,OBDRPT: 下傳OBD各項資料週期,
                                                    "IGN",//74,,
                                                    "IGNEN",//75,
                                                    "OBDGDTC",//76,OBDGDTC: 要求下傳DTCs封包,
                                                    "","","","","","","","","","","","",
                                                    "","","","","","","","","","","",""
                                                    };

    }
}
