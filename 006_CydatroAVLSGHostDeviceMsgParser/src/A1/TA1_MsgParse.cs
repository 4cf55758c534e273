/*
 * Parser for the A1 device protocol. AnalysisMsg copies the incoming bytes and loops, calling
 * AnalysisMsgSingle each time. That method reads the header through TA1_MsgInfo and hands the body
 * to the factory or constructor for its message type. For TCP and UDP, the loop then computes the
 * frame size from the header size and the message's DataLength, and cuts that many bytes from the
 * front so the next frame can be decoded. SMS and console input yield at most one message per
 * call. GetCommandType maps a command keyword to an ECommandType through its position in
 * DA1_CommandList.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
	/// <summary>
	/// TA1_MsgParse类：GHost A1协议分析器
	/// </summary>
	public class TA1_MsgParse : TMsgParse
	{
        #region 次要定位指令的结构体
        /// <summary>
        /// Positions matter: GetCommandType switches on the index where a keyword is found, so
        /// inserting or removing an entry shifts every later keyword. Blank entries fill unused
        /// positions, and a listed keyword whose index has no case returns FreeCommand.
        /// </summary>
        public static string[] DA1_CommandList = new string[]
		{
			"",
			"MODID",
			"HOSTS",
			"IPTYPE",
			"NETCFG",
			"APN",
			"SMSDST",
			"",
			"",
			"",
			"HB",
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
			"GF",
			"GFEN",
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
			"GETCAM",
			"",
			"",
			"",
			"",
			"IMEI"
		};
		#endregion


        #region 构造函数

        public TA1_MsgParse()
		{
			this.FMsgParserType = EMsgParserType.MsgParser_A1;
		}
		#endregion

		#region 获取A1消息

		/// <summary>
		/// 解析消息内容。将TCP流中的若干条消息分别组包，然后分别解析。
		/// </summary>
		/// <param name="data">二进制消息内容.</param>
		/// <returns>Object类：A1回馈消息类型或基本消息格式.</returns>
		public override TBaseMsg[] AnalysisMsg(byte[] data, EMsgConnectionType ConnectionType)
		{
			List<TBaseMsg> A1MSg = new List<TBaseMsg>();

			// Work on a copy so cutting frames off the front never touches the caller's array.
			byte[] databuf = new byte[data.Length];
			data.CopyTo(databuf, 0);

			while (databuf.Length > 0)
			{
				TBaseMsg amsg = null;
				try
				{
					amsg = AnalysisMsgSingle(databuf, ConnectionType);
				}
				catch (Exception)
				{
					// Any exception while decoding drops all remaining bytes and ends the loop;
					// messages already decoded are still returned, and the exception is not passed
					// on.
					databuf = new byte[0];
					break;
				}

				// A null result (unknown message type) stops parsing and leaves the rest of the
				// buffer unread.
				if (amsg == null)
					break;

				switch (ConnectionType)
				{
					case EMsgConnectionType.sms:
					case EMsgConnectionType.console:
						A1MSg.Add(amsg);
						// SMS and console data are one message each, so the method returns right
						// after the first.
						return A1MSg.ToArray();

					default:
						TA1_Header head = ((TA1_MsgInfo)amsg.MsgInfo).Header;

						TA1_MsgType type = (TA1_MsgType)head.GetMsgType();

						int size;
						byte[] tempp;
						switch (type.A1MsgType)
						{
							case EMsgType.A1_PositionMsg:
								// For position messages, CCD frames span the header plus
								// DataLength, and GPS frames also add the position header. Any
								// other subtype leaves size 0, so the whole remaining buffer is
								// consumed and the loop ends.
								size = 0; 
								switch (((TA1_PositionMsg)amsg).PosMsgType)
								{
									case DeviceMsgParser.A1.EPositionMsg_MsgType.CCDMsg:
										size = ((TA1_PositionMsg_MsgCCD)amsg).DataLength + TA1_Header_GPRS.HeadSize;
										break;
									case DeviceMsgParser.A1.EPositionMsg_MsgType.GPSMsg:
										size = ((TA1_PositionMsg)amsg).DataLength + TA1_Header_GPRS.HeadSize+ TA1_PositionMsg_GPS.PositionHeadSize;
										break;
								}

								if (size == 0)
									size = databuf.Length;

								tempp = TByteArray.CutBytes(ref databuf, 0, size);
								A1MSg.Add(amsg);
								break;
							case EMsgType.A1_ResponseMsg:
								// Response frames span the header, DataLength body bytes and two
								// more bytes; DataLength is the value MakeResponseMsg read from
								// the frame.
								size = TA1_Header_GPRS.HeadSize + ((TA1_ATResponseMsg)amsg).DataLength + 2 ;
								if (size == 0)
									size = databuf.Length;
								tempp = TByteArray.CutBytes(ref databuf, 0, size);
								A1MSg.Add(amsg);
								break;
							case EMsgType.A1_TextMsg:
								size = TA1_Header_GPRS.HeadSize + ((TA1_TextMsg)amsg).DataLength + 2 ;
								if (size == 0)
									size = databuf.Length;
								tempp = TByteArray.CutBytes(ref databuf, 0, size);
								A1MSg.Add(amsg);								
								break;
							case EMsgType.A1_Garmin:
								size = TA1_Header_GPRS.HeadSize + ((TA1_Garmin)amsg).DataLength + 2 ;
								if (size == 0)
									size = databuf.Length;
								tempp = TByteArray.CutBytes(ref databuf, 0, size);
								A1MSg.Add(amsg);
								break;
							// Request, error-response and acknowledgement messages have no length
							// rule here, so they take the rest of the buffer.
							default:
								A1MSg .Add(amsg );
								databuf = new byte[0];
								break;
						}
						break;
				}
			}
			return A1MSg.ToArray();
		}		
		#endregion

		#region 根据头得到正确的消息实例
		/// <summary>
		/// 根据头得到正确的消息实例
		/// </summary>
		/// <param name="data">未分析的消息</param>
		/// <param name="ConnectionType">连接类型</param>
		/// <returns>A1消息</returns>
		private TBaseMsg AnalysisMsgSingle(byte[] data, EMsgConnectionType ConnectionType)
		{
			TA1_MsgInfo MsgInfo = new TA1_MsgInfo(data, ConnectionType);			

			// The body passed on is everything after the header and may include following frames;
			// each factory takes from it only what its message needs.
			byte[] bodydata = TByteArray.GetBytes(data, MsgInfo.Header.GetHeadSize(), data.Length - MsgInfo.Header.GetHeadSize());
			
			TA1_MsgType type = (TA1_MsgType)MsgInfo.Header.GetMsgType();
			switch (type.A1MsgType)
			{
                case EMsgType.A1_RequestMsg:
                    return TA1_ATRequestCommand.MakeATRequestCommand(MsgInfo, bodydata);
				case EMsgType.A1_ResponseMsg:
					return TA1_ATResponseMsg.MakeResponseMsg(MsgInfo, bodydata);
				case EMsgType.A1_PositionMsg:
					return TA1_PositionMsg.MakePositionMsg(MsgInfo, bodydata);
				case EMsgType.A1_TextMsg:
					// Text messages are decoded with the parser's current encoding, set through
					// SetTextEncoding.
					return new TA1_TextMsg(MsgInfo, bodydata, this.FTextEncoding);
				case EMsgType.A1_ErrorResponse:
					return new TA1_ErrorResponse_Message(MsgInfo, bodydata);
				case EMsgType.A1_Acknowledgement:
					return new TA1_Acknowledgement(MsgInfo, bodydata);
				case EMsgType.A1_Garmin:
					return new TA1_Garmin(MsgInfo, bodydata);
				default:
					return null;
			}
		}
		#endregion

		#region 获取命令类型

        public static ECommandType GetCommandType(string comstr)
		{
			// Linear search in which only the input is upper-cased, so "hosts" matches "HOSTS" at
			// index 2 and returns A1_Hosts. A keyword not in the list returns none, and a null
			// argument throws.
			for (int i = 0; i <= DA1_CommandList.Length - 1; i++)
			{
				if (DA1_CommandList[i].CompareTo(comstr.ToUpper()) == 0)
				{
					switch (i)
					{
						case 1:
							return ECommandType.A1_ModemID;
						case 2:
							return ECommandType.A1_Hosts;
						case 3:
							return ECommandType.A1_IPType;
						case 4:
							return ECommandType.A1_NetConfig;
						case 5:
							return ECommandType.A1_APN;
						case 6:
							return ECommandType.A1_SMSDST;
						case 10:
							return ECommandType.A1_HeartBeat;
						case 28:
							return ECommandType.A1_PDSR;
						case 29:
							return ECommandType.A1_Getpds;


						case 45:
							return ECommandType.A1_GF;
						case 46:
							return ECommandType.A1_GFEN;

                        case 70:
                            return ECommandType.A1_IMEI;
						default:
							return ECommandType.FreeCommand;
					}
				}
			}
            return ECommandType.none;
		}

		#endregion
	}
}
