/*
 * Parses text lines and binary acknowledgements from Xseries devices, and builds command requests
 * for them. AnalysisMsg cuts a raw buffer into lines on CR LF (in UTF-16 form for SMS and console)
 * and passes each line to AnalysisMsgSingle, which builds a TXseries_MsgInfo for it. The
 * TXseries_Header inside that info classifies the line and records a head size, a '+' tag and a
 * '$…:' title. AnalysisMsgSingle then uses the category to build a position report, a plain or
 * MMSG response, a sync acknowledgement or an error response, and drops lines for which none of
 * these is produced. Outgoing requests derive from TXseries_ATRequestMsg, and Get_RequestMsg
 * encodes their ToATCommand text for the chosen transport.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.Xseries
{
	#region MsgType - Xseries
	/// <summary>
	/// Wraps an EMsgType so a header can return it through the TMsgType base type; callers cast
	/// back to read MsgType.
	/// </summary>
	public class TXseries_MsgType : TMsgType
	{
		EMsgType FMsgType;
		public TXseries_MsgType(EMsgType type)
		{
			this.FMsgType = type;
		}

		public EMsgType MsgType
		{
			get
			{
				return this.FMsgType;
			}
		}
	}
	#endregion

	#region MsgParse - Xseries
	public class TXseries_MsgParse : TMsgParse
	{
		public TXseries_MsgParse()
		{
			this.FMsgParserType		= EMsgParserType.MsgParser_Xseries;
		}

		/// <summary>
		/// Handles one line. It decodes the line, filters text lines, and then lets the header's
		/// category choose the message class. A category of none, or an unsupported connection
		/// type, yields null, which AnalysisMsg drops.
		/// </summary>
		private TBaseMsg AnalysisMsgSingle( byte[] data, EMsgConnectionType ConnectionType )
		{
			TXseries_MsgInfo Info		= new TXseries_MsgInfo( data, ConnectionType );
			TBaseMsg Result				= null;
			string StrData				= "";
			// TCP and UDP text uses the parser's FTextEncoding, SMS and console text is UTF-16,
			// and any other connection type leaves StrData empty.
			switch ( ConnectionType )
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
					StrData				= FTextEncoding.GetString( data );
					break;
				case EMsgConnectionType.sms:
				case EMsgConnectionType.console:
					StrData				= System.Text.Encoding.Unicode.GetString( data );
					break;
				default:
					break;
			}

			TXseries_MsgType MsgType	= (TXseries_MsgType)Info.Header.GetMsgType();
			// Acknowledgements are binary, so only text lines are round-tripped through
			// ASCIIFilter in SALT mode; the acknowledgement branch reads the untouched byte array
			// instead of StrData.
			if ( MsgType.MsgType != EMsgType.Xseries_Acknowledgement )
			{
				byte[] Filtered			= FTextEncoding.GetBytes( StrData );
				Filtered				= TByteArray.ASCIIFilter( Filtered, TByteArray.EFilterMode.TAF_FilterSALT );
				StrData					= FTextEncoding.GetString( Filtered );
			}

			switch ( ConnectionType )
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
				case EMsgConnectionType.sms:
				case EMsgConnectionType.console:
					switch ( MsgType.MsgType )
					{
						case EMsgType.Xseries_PositionMsg:
							// Drops the header so the position parser sees the unit id as its
							// first comma field.
							StrData			= StrData.Substring( Info.Header.GetHeadSize() );
							Result			= TXseries_PositionMsg.GetInstance( Info, StrData );
							break;
						case EMsgType.Xseries_ResponseMsg:
							// The first head-size characters hold the command name. Removing the
							// punctuation, the tag marker and the title leaves the bare command used to
							// pick the response kind.
							string Command	= StrData.Substring( 0, Info.Header.GetHeadSize() );
							// For "$QR:+ABC=1" the header size is 9, so Command is "$QR:+ABC=".
							// The removals below turn it into "QR+ABC", then "QRABC", then "ABC".
							// A command of one visible character or less is left as it is.
							if ( Command.Trim().Length > 1 )
							{
								Command		= Command.Replace( "$", "" );
								Command		= Command.Replace( ":", "" );
								Command		= Command.Replace( "=", "" );
								if ( Info.Header.Tag != "" )
									Command	= Command.Replace( "+", "" );
								if ( Info.Header.MsgTitle != "" )
									Command	= Command.Replace( Info.Header.MsgTitle, "" );
							}
							// The response object gets the full StrData, header included; Command
							// only chooses the class.
							if ( GetResponseType( Command ) == EResponseType.MMSG )
								Result		= new TXseries_ATResponseMsg_MMSG( Info, StrData );
							else
								Result		= new TXseries_ATResponseMsg_Normal( Info, StrData );
							break;
						case EMsgType.Xseries_Acknowledgement:
							// Synch gets the raw bytes rather than text, because its fields are
							// binary.
							Result			= TXseries_Synch.GetInstance( Info, data );
							break;
						case EMsgType.Xseries_ErrorResponse:
							Result			= TXseries_ErrorResponse_Message.GetInstance( Info, StrData );
							break;
						default:
							return null;
					}
					break;
				default:
					break;
			}
			return Result;
		}

		/// <summary>
		/// Returns one message for each line that parses, including an unterminated last line;
		/// lines that fail to parse are skipped. An unsupported connection type gives an empty
		/// array.
		/// </summary>
		public override TBaseMsg[] AnalysisMsg( byte[] SourceData, EMsgConnectionType ConnectionType )
		{
			List<TBaseMsg> Result		= new List<TBaseMsg>();
			List<byte[]> MsgList		= null;
			byte[] Splitter;
			switch ( ConnectionType )
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
					if ( SourceData.Length > 1 )
					{
						// Leading LF and CR bytes are stripped one at a time, and if nothing else
						// remains the call returns no messages. A one-byte buffer skips this step
						// and goes straight to the split.
						while ( ( SourceData[0] == 10 ) || ( SourceData[0] == 13 ) )
						{
							SourceData	= TByteArray.GetBytes( SourceData, 1, SourceData.Length - 1 );
							if ( SourceData.Length <= 0 )
								return new TBaseMsg[0];
						}
					}
					Splitter			= new byte[] { 13, 10 };
					MsgList				= TByteArray.divideStringBin( ref SourceData, Splitter );
					// Bytes after the last CR LF stay in SourceData and are added as a final line,
					// so an unterminated last message is still parsed.
					if ( SourceData.Length > 0 )
						MsgList.Add( SourceData );
					break;
				case EMsgConnectionType.sms:
				case EMsgConnectionType.console:
					// SMS and console buffers are UTF-16LE text, so CR and LF each take two bytes
					// with a zero high byte.
					Splitter			= new byte[] { 13, 0, 10, 0 };
					MsgList				= TByteArray.divideStringBin( ref SourceData, Splitter );
					if ( SourceData.Length > 0 )
						MsgList.Add( SourceData );
					break;
				default:
					break;
			}

			if ( MsgList != null )
			{
				foreach ( byte[] Msg in MsgList )
				{
					TBaseMsg Item		= AnalysisMsgSingle( Msg, ConnectionType );
					if ( Item != null )
						Result.Add( Item );
				}
			}
			return Result.ToArray();
		}

		/// <summary>
		/// Compares the upper-cased command with each entry of DXseries_ResponseList. A match at
		/// index 0, "MMSG", selects the MMSG response, so "mmsg" maps there too. Any other match,
		/// or no match, gives Normal.
		/// </summary>
		public static EResponseType GetResponseType( string comstr )
		{
			for ( int i = 0; i <= DXseries_ResponseList.Length - 1; i++ )
			{
				if ( DXseries_ResponseList[i].CompareTo( comstr.ToUpper() ) == 0 )
				{
					switch ( i )
					{
						case 0:
							return EResponseType.MMSG;
						default:
							return EResponseType.Normal;
					}
				}
			}
			return EResponseType.Normal;
		}

		/// <summary>
		/// Order matters here, because GetResponseType maps by index and only index 0 is special.
		/// </summary>
		public static string[] DXseries_ResponseList = { "MMSG" };
	}
	#endregion

	#region MsgInfo - Xseries
	#region MsgInfo - Xseries
	public class TXseries_MsgInfo : TMsgInfo
	{
		TXseries_Header		FHeaderData;
		/// <summary>
		/// The header is built from the unfiltered bytes first. After that, for TCP and UDP frames
		/// that are not acknowledgements, the stored Fmsg is replaced by the ASCIIFilter output;
		/// SMS and console frames keep their raw UTF-16 bytes.
		/// </summary>
		public TXseries_MsgInfo( byte[] data, EMsgConnectionType ConnectionType )
		{
			this.Fmsg					= data;
			this.FConnectionType		= ConnectionType;

			this.FHeaderData			= new TXseries_Header( data, FConnectionType );
			if ( ((TXseries_MsgType)this.FHeaderData.GetMsgType()).MsgType != EMsgType.Xseries_Acknowledgement )
			{
				switch ( this.FConnectionType )
				{
					case EMsgConnectionType.tcp:
					case EMsgConnectionType.udp:
						this.Fmsg					= TByteArray.ASCIIFilter( data, TByteArray.EFilterMode.TAF_FilterSALT ); break;
					default:
						break;
				}
			}
		}
		public TXseries_Header Header
		{
			get
			{
				return FHeaderData;
			}
		}
	}
	#endregion
	#endregion

	#region Header - Xseries
	public class TXseries_Header
	{
		protected EHeadeType					FHeadeType;
		private EMsgType						FMsgType		= EMsgType.none;
		private string							FTag			= "";
		private string							FMsgTitle		= "";
		private int								FHeaderSize		= 0;

		/// <summary>
		/// Classifies one line and measures how many leading characters belong to the header,
		/// filling in the title, the '+' tag and FHeaderSize. FMsgType stays none when no rule
		/// matches, when the frame is shorter than two bytes, or when the connection type is
		/// unsupported.
		/// </summary>
		public TXseries_Header(byte[] msg, EMsgConnectionType ConnectionType)
		{
			string StrMsg	= TByteArray.ConvertToString( msg );
			this.FHeadeType = EHeadeType.Xseries_GPRS;
			if ( msg.Length < 2 )
			{
				this.FMsgType = EMsgType.none;
				return;
			}

			// A 0xFA 0xF8 prefix marks a binary sync acknowledgement, which is not decoded as
			// text.
			if ( ( msg[0] == 0xFA ) && ( msg[1] == 0xF8 ) )
			{
				this.FMsgType	= EMsgType.Xseries_Acknowledgement;
				return;
			}
			else
			{
				string AmsiStr = "";
				switch ( ConnectionType )
				{
					case EMsgConnectionType.tcp:
					case EMsgConnectionType.udp:
						AmsiStr = System.Text.Encoding.ASCII.GetString( msg );
						break;
					case EMsgConnectionType.sms:
					case EMsgConnectionType.console:
						AmsiStr = System.Text.Encoding.Unicode.GetString( msg );
						break;
					default:
						return;
				}
				AmsiStr									= AmsiStr.Trim();
				// The title comes from the trimmed, decoded text, while the tag and the sizes are
				// measured on StrMsg, the copy filtered with TAF_FilterAll.
				FMsgTitle								= GetTitle(AmsiStr);

				StrMsg = TByteArray.ASCIIFilter( StrMsg, TByteArray.EFilterMode.TAF_FilterAll);
				List<string> Str = TByteArray.divideSring( StrMsg, "," );
				if ( '$' == msg[0] )
				{
					// Counts the leading '$'. Each case below then adds the title's length and any
					// tag.
					FHeaderSize++;
					#region Response MSG or WarningMSG
					switch ( this.FMsgTitle )
					{
						// RP falls out of the switch to the position check below; every other
						// title returns from inside the switch.
						case "RP":
						    break;
						case "MSG":
							FHeaderSize			+= 3;
							this.FMsgType		= EMsgType.Xseries_ResponseMsg;
							return;
						case "ER":
							FHeaderSize			+= 2;
							FTag				= GetTag( StrMsg );
							FHeaderSize			+= (FTag.Length + 2 ) ;
							this.FMsgType		= EMsgType.Xseries_ErrorResponse;
							return;
						case "ERR":
							FHeaderSize			+= 3;
							FTag				= GetTag( StrMsg );
							FHeaderSize			+= (FTag.Length + 3 ) ;
							this.FMsgType		= EMsgType.Xseries_ErrorResponse;
							return;
						case "QR":
							FHeaderSize			+= 2;
							FTag				= GetTag( StrMsg );
							// With an '=' present, the header runs through it: for "$QR:+ABC=1"
							// the size becomes 8 + 1 = 9, the index just after '='. Without an
							// '=', the size is 1 + 2 + tag length + 2.
							if ( StrMsg.IndexOf( "=" ) >= 0 )
							{
								FHeaderSize		= StrMsg.IndexOf( "=" ) + 1;
							}
							else
							{
								FHeaderSize		+= FTag.Length + 2;
							}
							this.FMsgType		= EMsgType.Xseries_ResponseMsg;
							return;
						case "OK":
						case "PR":
						    FHeaderSize			+= 2;
						    FTag				= GetTag( StrMsg );
						    FHeaderSize			+= FTag.Length + 2;
						    this.FMsgType		= EMsgType.Xseries_ResponseMsg;
						    return;
						default:
							// A '$' line with no title, or with an unknown one, counts only the
							// '$' and the tag text. "$+ABC=1" has no ':', so it has no title, its
							// tag is "ABC" and its size is 4.
							FTag				= GetTag( StrMsg );
							FHeaderSize			+= FTag.Length;
							this.FMsgType		= EMsgType.Xseries_ResponseMsg;
							return;
					}
					FHeaderSize					+= 2;		//最尾,分隔符號
					#endregion
					Str							= TByteArray.divideSring( StrMsg, "," );
					// An RP line is a position report only when its second field is 10 characters
					// long; otherwise FMsgType stays none and AnalysisMsgSingle returns null. For
					// "$RP:ABC,<id>,…" the tag is "ABC" and the size becomes 3 + 5 = 8, exactly
					// the length of "$RP:ABC,".
					if ( Str.Count > 1 )
					{
						if ( Str[1].Length == 10 )
						{
							this.FMsgType		= EMsgType.Xseries_PositionMsg;
							
							int TagPos			= Str[0].IndexOf(':');
							if ( TagPos > 0 )
							{
								this.FTag		= Str[0].Substring( TagPos + 1 );
								FHeaderSize		+= (FTag.Length + 2);
							}
						}
					}
				}
				else
				{
					//	Position Type
					if ( Str.Count > 1 )
					{
						if ( Str[0].Length == 10 )
						{
							this.FMsgType	= EMsgType.Xseries_PositionMsg;
							return;
						}
					}
					FTag						= GetTag( StrMsg );
					FHeaderSize					+= FTag.Length;
					this.FMsgType				= EMsgType.Xseries_ResponseMsg;
					return;
				}
			}
		}
		public EHeadeType		HeadeType
		{
			get
			{
				return FHeadeType;
			}
		}
		public int GetHeadSize()
		{
			return FHeaderSize;
		}
		public TMsgType GetMsgType()
		{
			return new TXseries_MsgType( FMsgType );
		}
		public string Tag
		{
			get
			{
				return FTag;
			}
		}
		public string MsgTitle
		{
			get
			{
				return FMsgTitle;
			}
		}

		/// <summary>
		/// Returns the text after the first '+' up to the first '=', so "$QR:+ABC=1" gives "ABC". A
		/// line with no '+', with no '=', or with the '=' before the '+' gives an empty string.
		/// </summary>
		public static string GetTag( string str )
		{
			int TagPos			= str.IndexOf('+');
			if ( TagPos > -1 )
			{
				int EndChar			= str.IndexOf('=');
				if ( EndChar > TagPos )
				{
					if ( EndChar > -1 )
					{
						return str.Substring( TagPos + 1, EndChar - ( TagPos + 1 ) );
					}
					else
						return str.Substring( TagPos + 1 );
				}
			}
			return "";
		}
		/// <summary>
		/// Returns the text between a leading '$' and the first ':', such as "QR" from
		/// "$QR:+ABC=1". "$:" or a line with no ':' gives an empty string.
		/// </summary>
		public static string GetTitle( string str )
		{
			if ( str[0] == '$' )
			{
				int TagPos	= str.IndexOf(':');
				if ( TagPos > 0 )
					return str.Substring(1, TagPos - 1 );
			}
			return "";
		}
	}
	#endregion

	#region AT Response
	/// <summary>
	/// Base for command responses. It keeps the whole line as its text, and subclasses set
	/// FResponseType and may parse the line further.
	/// </summary>
	public abstract class TXseries_ATResponseMsg : TBaseMsg
	{
		protected string				FText;
		protected EResponseType			FResponseType;
		public EResponseType	ResponseType
		{
			get
			{
				return FResponseType;
			}
		}
		public TXseries_ATResponseMsg( TXseries_MsgInfo msginfo, string data )
		{
			this.MsgInfo		= msginfo;
			this.FText			= data;
		}
		#region Implement
		public override string DataToString()
		{
			return FText;
		}
		#endregion
	}
	#region TXseries_ATResponseMsg_MMSG
	public class TXseries_ATResponseMsg_MMSG : TXseries_ATResponseMsg
	{
		string					FMMSGText		= "";
		DateTime				FMsgDateTime	= DateTime.Now;
		public DateTime MsgDateTime
		{
			get
			{
				return FMsgDateTime;
			}
		}
		public string MMSGText
		{
			get
			{
				return FMMSGText;
			}
		}
		public TXseries_ATResponseMsg_MMSG( TXseries_MsgInfo msginfo, string data )
			:base( msginfo, data )
		{
			FResponseType	= EResponseType.MMSG;
			Parser( data );
		}
		/// <summary>
		/// Reads "…=time,text". The part after the first '=' is split on commas. The first piece is
		/// read as a four-digit year followed by two digits each for month, day, hour and minute,
		/// with the rest as seconds, and the second piece becomes MMSGText. With fewer than two
		/// pieces, both keep their defaults.
		/// </summary>
		void Parser( string str )
		{
			if ( str.Length > 0 )
			{
				int ValuesPos			= str.IndexOf('=');
				if ( ValuesPos == -1 )
					return;
				if ( str.Length > ValuesPos + 1 )
				{
					string MsgTime	= str.Substring( ValuesPos + 1 );
					char[] delimiterChars		= { ',' };
					string[] TimeMsgArray	= MsgTime.Split( delimiterChars );
					if ( TimeMsgArray.Length >= 2 )
					{
						string TimeStr		= TimeMsgArray[0];
						int Year			= int.Parse( TByteArray.CutString( ref TimeStr, 4 ) );
						int Month			= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
						int Day				= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
						int Hour			= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
						int Min				= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
						int Sec				= int.Parse( TimeStr );
						// A zero month or day leaves the time at the DateTime.Now taken when the
						// object was built.
						if ( Month > 0 && Day > 0)
							FMsgDateTime	= new DateTime( Year, Month, Day, Hour, Min, Sec );

						// Only the piece up to the next comma is kept, so text that itself holds
						// commas is cut off there.
						FMMSGText			= TimeMsgArray[1];
					}
				}
			}
		}
	}
	#endregion
	#region TXseries_ATResponseMsg_Normal
	public class TXseries_ATResponseMsg_Normal : TXseries_ATResponseMsg
	{
		public TXseries_ATResponseMsg_Normal(TXseries_MsgInfo msginfo, string data)
			:base( msginfo, data )
		{
			FResponseType	= EResponseType.Normal;
		}
	}
	#endregion
	#endregion

	#region Position
	public class TXseries_PositionMsg : TBaseMsg
	{
		private SXseries_PositionMsg				BaseData;
		public string UnitID
		{
			get
			{
				return BaseData.UnitID;
			}
		}
		/// <summary>
		/// Returns null for a null info, for empty data, or when the parsed unit id is missing or
		/// not 1 to 10 characters long.
		/// </summary>
		public static TXseries_PositionMsg GetInstance( TXseries_MsgInfo msginfo, string data )
		{
			if ( msginfo != null )
			{
				if ( data != "" )
				{
					TXseries_PositionMsg Result		= new TXseries_PositionMsg( msginfo, data );
					if ( Result.UnitID != null )
					{
						if ( Result.UnitID.Length > 0 && Result.UnitID.Length <= 10 )
							return Result;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// Fields by position: 0 unit id, 1 time, 2 longitude, 3 latitude, 4 speed, 5 heading, 6
		/// altitude, 7 satellites, 8 report id, 9 inputs, 10 outputs, and 11 onward extra data. A
		/// line with fewer than 11 fields leaves BaseData untouched.
		/// </summary>
		private TXseries_PositionMsg( TXseries_MsgInfo msginfo, string data )
		{
			this.MsgInfo			= msginfo;
			List<string> colstrcol			= TByteArray.divideSring( data, "," );
			if ( colstrcol.Count >= 11 )
			{
				BaseData.UnitID					= colstrcol[0];
				string TimeStr					= colstrcol[1];
				// The time has the same layout as the MMSG time: a four-digit year, then month,
				// day, hour and minute of two digits each, then whatever remains as seconds. A
				// zero month or day leaves GPSTime unset.
				int Year						= int.Parse( TByteArray.CutString( ref TimeStr, 4 ) );
				int Month						= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
				int Day							= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
				int Hour						= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
				int Min							= int.Parse( TByteArray.CutString( ref TimeStr, 2 ) );
				int Sec							= int.Parse( TimeStr );
				if ( Month > 0 && Day > 0)
					BaseData.GPSTime				= new DateTime( Year, Month, Day, Hour, Min, Sec );

				BaseData.Longitude				= float.Parse( TimeStr = colstrcol[2] );
				BaseData.Latitude				= float.Parse( TimeStr = colstrcol[3] );

				// Empty fields from index 4 onward read as zero instead of being parsed; longitude
				// and latitude get no such default.
				if ( colstrcol[4] != "" )
					BaseData.Speed					= float.Parse(colstrcol[4]);
				else
					BaseData.Speed					= 0.0f;
				if ( colstrcol[5] != "" )
					BaseData.Heading				= float.Parse(colstrcol[5]);
				else
					BaseData.Heading				= 0.0f;
				if ( colstrcol[6] != "" )
					BaseData.Altitude				= float.Parse(colstrcol[6]);
				else
					BaseData.Altitude				= 0.0f;

				if ( colstrcol[7] != "" )
					BaseData.Satellites			= byte.Parse( (colstrcol[7]) );
				else
					BaseData.Satellites				= 0;

				if ( colstrcol[8] != "" )
					BaseData.ReportId				= int.Parse( (colstrcol[8]) );
				else
					BaseData.ReportId				= 0;

				if ( colstrcol[9] != "" )
					BaseData.IOInput				= byte.Parse( (colstrcol[9]) );
				else
					BaseData.IOInput				= 0;

				if ( colstrcol[10] != "" )
					BaseData.IOOutput				= byte.Parse( (colstrcol[10]) );
				else
					BaseData.IOOutput				= 0;

				// Rejoins fields 11 onward with commas. An empty field adds no text but still adds
				// a comma once something comes before it, so "A","","B" gives "A,,B". Leading
				// empty fields vanish: "","B" gives "B".
				BaseData.ExtendData						= "";
				for ( int i = 11; i <= colstrcol.Count - 1; i++ )
				{
					if ( BaseData.ExtendData != "" )
						BaseData.ExtendData		+= ",";

					if ( colstrcol[i] != "" )
						BaseData.ExtendData		+= colstrcol[i];
				}
			}
		}

#region Implement
		/// <summary>
		/// Returns the stored frame decoded whole, header included: ASCII for TCP and UDP, UTF-16
		/// for SMS and console, and empty for any other type.
		/// </summary>
		public override string DataToString()
		{
			switch ( this.MsgInfo.ConnectionType )
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
					return System.Text.Encoding.ASCII.GetString( this.MsgInfo.msg );
				case EMsgConnectionType.sms:
				case EMsgConnectionType.console:
					return System.Text.Encoding.Unicode.GetString( this.MsgInfo.msg );
			}
			return "";
		}
#endregion

		public SXseries_PositionMsg DataToStruct()
		{
			return BaseData;
		}
	}
	#endregion

	#region Response
	public class TXseries_Synch: TBaseMsg
	{
		byte[]					FData;
		ushort					FSyncID				= 0;
		uint					FUnitID				= 0;

		/// <summary>
		/// Accepts only data of at least two bytes that starts with 0xFA 0xF8, and drops any result
		/// whose unit id reads as 0.
		/// </summary>
		public static TXseries_Synch GetInstance( TXseries_MsgInfo msginfo, byte[] data )
		{
			if ( msginfo != null )
			{
				if ( data.Length >= 2 )
				{
					if ( ( data[0] == 0xFA ) && ( data[1] == 0xF8 ) )
					{
						TXseries_Synch Result		= new TXseries_Synch( msginfo, data );
						if ( Result.UnitID != 0 )
						{
							return Result;
						}
					}
				}
			}
			return null;
		}
		private TXseries_Synch( TXseries_MsgInfo msginfo, byte[] data )
		{
			this.MsgInfo			= msginfo;
			FData					= data;

			// This first two-byte read passes over the 0xFA 0xF8 prefix. A 16-bit sync id and a
			// 32-bit unit id follow, eight bytes in all.
			TByteArray.UInt16Convert( ref data );
			FSyncID					= TByteArray.UInt16Convert( ref data );
			FUnitID					= TByteArray.UInt32Convert( ref data );
		}

		#region Implement
		/// <summary>
		/// Shows the whole frame as hex, because it is binary.
		/// </summary>
		public override string DataToString()
		{
			return TByteArray.ConverBytesToHex( FData );
		}
		#endregion

		#region Property
		public byte[] data
		{
			get
			{
				return FData;
			}
		}
		public ushort SyncID
		{
			get
			{
				return FSyncID;
			}
		}
		public uint UnitID
		{
			get
			{
				return FUnitID;
			}
		}
		#endregion
	}
	#endregion

	#region Request
	#region Abstract
	/// <summary>
	/// Base for outgoing commands. A subclass supplies the command text through ToATCommand, and
	/// Get_RequestMsg encodes it for the transport. A new request defaults to a query with command
	/// type none.
	/// </summary>
	public abstract class TXseries_ATRequestMsg : TBaseMsg
	{
		protected ECommandType					FCommandType	= ECommandType.none;
		protected ERequestType					FRequestType	= ERequestType.Query;

		public TXseries_ATRequestMsg()
		{
		}

		// Abstract
		public abstract string ToATCommand();

		#region Property
		public ECommandType CommandType
		{
			get
			{
				return FCommandType;
			}
			set
			{
				FCommandType = value;
			}
		}
		#endregion

		#region Public Function
		/// <summary>
		/// TCP, UDP and SMS send the encoded text alone, console appends bytes 13 and 10 after it,
		/// and any other connection type returns null.
		/// </summary>
		public byte[] Get_RequestMsg( EMsgConnectionType type, System.Text.Encoding TextEncoding )
		{
			byte[] Result;
			switch ( type )
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
					Result			= TextEncoding.GetBytes( ToATCommand() );
					break;
				case EMsgConnectionType.sms:
					Result			= TextEncoding.GetBytes( ToATCommand() );
					break;
				case EMsgConnectionType.console:
					string data		= ToATCommand();
					Result			= TextEncoding.GetBytes( data );
					byte[] dd		= new byte[ Result.Length + 2 ];
					Result.CopyTo( dd, 0 );
					dd[Result.Length]		= 13;
					dd[Result.Length+1]		= 10;
					return dd;
				default:
					return null;
			}
			return Result;
		}
		#endregion
	}
	#endregion
	#endregion

	#region ErrorResponse - Xseries
	public class TXseries_ErrorResponse_Message : TErrorResponse
	{
		string						FOrgData;
		int							FErrorCode;
		/// <summary>
		/// Returns null only for a null info or empty text; the error code is read during
		/// construction.
		/// </summary>
		public static TXseries_ErrorResponse_Message GetInstance( TXseries_MsgInfo msginfo, string data )
		{
			if ( msginfo != null )
			{
				if ( data != "" )
				{
					return new TXseries_ErrorResponse_Message( msginfo, data );
				}
			}
			return null;
		}
		/// <summary>
		/// Always a Message-kind error, and keeps the line as received for DataToString.
		/// </summary>
		private TXseries_ErrorResponse_Message(TXseries_MsgInfo msginfo, string data)
		{
			FErrorType			= EErrorType.Message;
			this.MsgInfo		= msginfo;
			FOrgData			= data;

			FErrorCode			= GetErrorCode( data );
		}

#region Implement
		public override string DataToString()
		{
			return FOrgData;
		}
#endregion

		public int ErrorCode
		{
			get
			{
				return FErrorCode;
			}
		}

		/// <summary>
		/// Reads the integer after the first '=', so "$ER:+X=5" gives 5. With no '=', Pos becomes
		/// 0, and with '=' as the last character nothing follows it; both cases give 0. Text after
		/// the '=' that is not an integer makes int.Parse throw.
		/// </summary>
		private int  GetErrorCode( string data )
		{
			int Pos		= data.IndexOf( '=' );
			Pos ++;
			if ( Pos > 0 )
			{
				if ( data.Length >= ( Pos + 1 ) )
				{
					string str = data.Substring( Pos );
					return int.Parse(str);
				}
			}
			return 0;

		}
	}
	#endregion

	#region AT Command
	#region FreeCommand
	/// <summary>
	/// Sends the caller's text unchanged as the command. Only the CR LF that console sending
	/// appends is added, so any other prefix or terminator the device needs must already be in
	/// Command.
	/// </summary>
	public class TXseries_ATRequestMsg_FreeCommand : TXseries_ATRequestMsg
	{
		string						FCommand;
		public TXseries_ATRequestMsg_FreeCommand( string Command )
		{
			FCommand				= Command;
			this.CommandType		= ECommandType.FreeCommand;
		}

#region Implement
		public override string DataToString()
		{
			string Result = "";
			Result	+=	FCommand.ToString();
			return Result;
		}
		public override string ToATCommand()
		{
			return FCommand;
		}
#endregion
	}
	#endregion
	#endregion
}
