/*
 * Abstract base for protocol parsers. GetInstance builds a new parser for a parser-type value and
 * returns null for unknown ones, and subclasses implement AnalysisMsg to split raw bytes into
 * messages. The text encoding starts as Encoding.Default, and SetTextEncoding replaces it,
 * ignoring null.
 */
using System.Text;

namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
	public abstract class TMsgParse
	{
		/// <summary>
		/// Encoding.Default is the system ANSI code page on .NET Framework and UTF-8 on .NET Core,
		/// so text decoding depends on the runtime until SetTextEncoding is called.
		/// </summary>
		protected Encoding FTextEncoding = Encoding.Default;
		protected EMsgParserType FMsgParserType;
		/// <summary>
		/// 解析消息内容
		/// </summary>
		/// <param name="data">二进制消息内容</param>
		/// <returns>消息内容类</returns>
		public abstract TBaseMsg[] AnalysisMsg(byte[] data, EMsgConnectionType ConnectionType);

		public Encoding DefaultEncoding
		{
			get { return FTextEncoding; }
		}

		public EMsgParserType MsgParserType
		{
			get { return FMsgParserType; }
		}

		/// <summary>
		/// 解析器的默认文本编码格式
		/// </summary>
		/// <param name="aEncoding">Encoding文本格式</param>
		public virtual void SetTextEncoding(Encoding aEncoding)
		{
			if (aEncoding != null)
				FTextEncoding = aEncoding;
		}

		/// <summary>
		/// 消息解析器工厂
		/// </summary>
		/// <param name="ParserType">解析器类型</param>
		public static TMsgParse GetInstance(EMsgParserType ParserType)
		{
			switch (ParserType)
			{
				case EMsgParserType.MsgParser_A1:
					return new DeviceMsgParser.A1.TA1_MsgParse();
				case EMsgParserType.MsgParser_EV6:
					return new DeviceMsgParser.EV6.TEV6_MsgParse();
				case EMsgParserType.MsgParser_P1:
					return new DeviceMsgParser.P1.TP1_MsgParse();
				case EMsgParserType.MsgParser_TTIA:
					return new DeviceMsgParser.TTIA.TTTIA_MsgParse();
				case EMsgParserType.MsgParser_U1:
					return new DeviceMsgParser.U1.TU1_MsgParse();
				case EMsgParserType.MsgParser_Xseries:
					return new DeviceMsgParser.Xseries.TXseries_MsgParse();
                case EMsgParserType.MsgParser_U1EPA:
                    return new DeviceMsgParser.U1EPA.TU1EPA_MsgParse();
				default:
					return null;
			}
		}		
	}
}
