/*
 * Dispatches raw EV6 messages to parsed message objects and recognises EV6 command names.
 * AnalysisMsg wraps the bytes in a TEV6_MsgInfo and asks its header for the message kind through
 * TEV6_MsgType. For tcp and udp it then builds at most one position or AT response message. sms
 * and console input, and any other kind, give an empty array. GetCommandType checks a name against
 * the fixed command list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Cydatro.AVLS.GHost.Utility;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.EV6
{
    /// <summary>
    /// Wraps an EMsgType so the EV6 header can return it as a TMsgType; the value is fixed at
    /// construction.
    /// </summary>
    public class TEV6_MsgType : TMsgType
    {
        private EMsgType FEV6MsgType;
        public TEV6_MsgType(EMsgType type)
        {
            FEV6MsgType = type;
        }
        public EMsgType EV6MsgType
        {
            get { return FEV6MsgType; }
        }
    }

    public class TEV6_MsgParse : TMsgParse
    {
        /// <summary>
        /// Only membership matters to GetCommandType, not position; because of the "" entries, an
        /// empty name also counts as a command.
        /// </summary>
        public static string[] DEV6_CommandList = {"",
                                                      "MODID",//1
                                                      "HOSTS",//2
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "HB",//10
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
                                                      "PDSR",
                                                      "GETPDS",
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
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "",
                                                      "GETCAM"
                                                    };
        public TEV6_MsgParse()
        {
            FMsgParserType = EMsgParserType.MsgParser_EV6;
        }

        public override TBaseMsg[] AnalysisMsg(byte[] data, EMsgConnectionType ConnectionType)
        {
            List<TBaseMsg> lstResult = new List<TBaseMsg>();
            // The info, and with it the header, is built for every connection type, including
            // those that produce no message below.
            TEV6_MsgInfo msginfo = new TEV6_MsgInfo(data, ConnectionType);
            TBaseMsg tmp = null;
            switch (ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // The header's result is cast to TEV6_MsgType; any other TMsgType would throw
                    // InvalidCastException here.
                    TEV6_MsgType msgtype = (TEV6_MsgType)msginfo.Header.GetMsgType();
                    switch (msgtype.EV6MsgType)
                    {
                        case EMsgType.EV6_PositionMsg:
                            tmp = new TEV6_PositionMsg(msginfo, data);
                            break;
                        case EMsgType.EV6_ResponseMsg:
                            tmp = new TEV6_ATResponseMsg(msginfo, data);
                            break;
                    }
                    break;
                case EMsgConnectionType.sms:
                    break;
                case EMsgConnectionType.console:
                    break;
            }
            // The returned array has zero or one element.
            if (tmp != null) lstResult.Add(tmp);
            return lstResult.ToArray();
        }

        public static ECommandType GetCommandType(string comstr)
        {
            // Each entry is compared with the upper-cased name: "hb" matches "HB" and returns
            // FreeCommand, as does "", while a null name throws. No match gives none.
            for (int i = 0; i <= DEV6_CommandList.Length - 1; i++)
            {
                if (DEV6_CommandList[i].CompareTo(comstr.ToUpper()) == 0)
                    return ECommandType.FreeCommand;
            }
            return ECommandType.none;
        }
    }
}
