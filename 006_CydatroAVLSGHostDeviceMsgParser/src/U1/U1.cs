/*
 * Reads U1 device frames. A header class for each transport turns the leading bytes or text of a
 * frame into a message category, and TU1_MsgInfo keeps the raw bytes with the header that
 * TU1_Header.GetInstance picks for the connection type. GPRS frames carry a four-byte binary
 * header whose encoding byte and type byte together choose the category. SMS and console frames
 * are UTF-16 text classified by their comma fields, and system frames always report an error whose
 * kind comes from the first byte. MakeHeader builds binary headers for outgoing frames, and the
 * SMS helpers pull the key and value out of a "$key=value" reply line.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	public class TU1_Header_GPRS : TU1_Header
	{
		public ushort		FTransactionID;
		public byte			FMesEncoding;
		public byte			FMessageType;

		/// <summary>
		/// Reads in wire order: two bytes of transaction id, then the encoding byte, then the type
		/// byte. Each TByteArray call gets msg by ref and the next one reads on from it, so these
		/// three lines must stay in this order.
		/// </summary>
		public TU1_Header_GPRS(byte[] msg)
		{
			this.FHeadeType = EHeadeType.U1_GPRS;
			this.FTransactionID = TByteArray.UInt16ConvertSequela(ref msg);
			this.FMesEncoding	= TByteArray.ByteConvert(ref msg);
			this.FMessageType	= TByteArray.ByteConvert(ref msg);
		}

		/// <summary>
		/// Fixed at 4, matching the 2 + 1 + 1 bytes the constructor reads and DataToBytes writes.
		/// </summary>
		public static int HeadSize
		{
			get
			{
				return 4;
			}
		}

		#region Implement
		public override int GetHeadSize()
		{
			return HeadSize;
		}
		/// <summary>
		/// The category depends on the (encoding, type) pair: (1,0) request, (1,1) response, (0,2)
		/// position, (0,3) acknowledgement, (2,2) text, (3,2) Garmin, (1,4) error. Any other pair,
		/// such as (0,0), gives none.
		/// </summary>
		public override TMsgType GetMsgType()
		{
			if ( ( this.FMesEncoding == 1 ) && ( this.FMessageType == 0 ) )
			{
				return new TU1_MsgType( EMsgType.U1_RequestMsg );
			}
			else if ( ( this.FMesEncoding == 1 ) && ( this.FMessageType == 1 ) )
			{
				return new TU1_MsgType( EMsgType.U1_ResponseMsg );
			}
			else if ( ( this.FMesEncoding == 0 ) && ( this.FMessageType == 2 ) )
			{
				return new TU1_MsgType( EMsgType.U1_PositionMsg );
			}
			else if ( ( this.FMesEncoding == 0 ) && ( this.FMessageType == 3 ) )
			{
				return new TU1_MsgType( EMsgType.U1_Acknowledgement );
			}
			else if ( ( this.FMesEncoding == 2 ) && ( this.FMessageType == 2 ) )
			{
				return new TU1_MsgType( EMsgType.U1_TextMsg );
			}
			else if ( ( this.FMesEncoding == 3 ) && ( this.FMessageType == 2 ) )
			{
				return new TU1_MsgType( EMsgType.U1_Garmin );
			}
			else if ( ( this.FMesEncoding == 1 ) && ( this.FMessageType == 4 ) )
			{
				return new TU1_MsgType( EMsgType.U1_ErrorResponse );
			}
			else
			{
				return new TU1_MsgType( EMsgType.none );
			}
		}
		public override string DataToString()
		{
			string Result = "";
			Result += this.FTransactionID.ToString() + ",";
			Result += this.FMesEncoding.ToString() + ",";
			Result += this.FMessageType.ToString();

			return Result;
		}
		/// <summary>
		/// Rebuilds the four header bytes. The transaction id goes through BitConverter, so its two
		/// bytes come out in the host's byte order.
		/// </summary>
		public override byte[] DataToBytes()
		{
			byte[] Result;
			byte[]	data	= BitConverter.GetBytes( FTransactionID );

			Result		= new byte[4];
			Result[0]	= data[0];
			Result[1]	= data[1];
			Result[2]	= this.FMesEncoding;
			Result[3]	= this.FMessageType;

			return Result;
		}
		#endregion

		/// <summary>
		/// Only the first two bytes of BitConverter.GetBytes(TransID) are used; on a little-endian
		/// host these are its low 16 bits, so TransID 0x1234 as a request gives 34 12 01 00. Types
		/// other than request, acknowledgement and text leave all four bytes zero, which GetMsgType
		/// reads back as none.
		/// </summary>
		public static TU1_Header MakeHeader( ulong TransID, EMsgType type )
		{
			byte[] data		= BitConverter.GetBytes( TransID );
			byte[]	Result;

			Result		= new byte[4];

			switch ( type )
			{
				case EMsgType.U1_RequestMsg:
					Result[0]	= data[0];
					Result[1]	= data[1];
					Result[2]	= 1;
					Result[3]	= 0;
					break;
				case EMsgType.U1_Acknowledgement:
					Result[0]	= data[0];
					Result[1]	= data[1];
					Result[2]	= 0;
					Result[3]	= 3;
					break;
				case EMsgType.U1_TextMsg:
					Result[0]	= data[0];
					Result[1]	= data[1];
					Result[2]	= 2;
					Result[3]	= 2;
					break;
				default:
					break;
			}
			return new TU1_Header_GPRS( Result );
		}

	}

	#region Header - U1
	/// <summary>
	/// SMS frames have no binary prefix. The whole frame is UTF-16 text, so the head size is 0 and
	/// no header bytes are produced.
	/// </summary>
	public class TU1_Header_SMS : TU1_Header
	{
		string FMsg;
		public TU1_Header_SMS(byte[] msg)
		{
			FHeadeType	= EHeadeType.U1_SMS;
			this.FMsg = System.Text.Encoding.Unicode.GetString( msg );
		}

		#region Implement
		public override int GetHeadSize()
		{
			return 0;
		}
		public override TMsgType GetMsgType()
		{
			List<string> Result = TByteArray.divideSring( FMsg, "," );
			if ( Result.Count > 0 )
			{
				// A first comma field of exactly 10 digits, the modem id, marks a position report;
				// anything else, such as "$OBDGDTC=2", or an empty message, is treated as a response.
				if ( ( Result[0].Length == 10 ) && TByteArray.IsNumber( Result[0] ) )
					return new TU1_MsgType( EMsgType.U1_PositionMsg );
				else
					return new TU1_MsgType( EMsgType.U1_ResponseMsg );
			}
			else
				return new TU1_MsgType( EMsgType.U1_ResponseMsg );
		}
		public override byte[] DataToBytes()
		{
			return new byte[0];
		}
		public override string DataToString()
		{
			return "";
		}
		#endregion

		/// <summary>
		/// Returns the text between a leading '$' and the first '=': "$OBDGDTC=2" gives "OBDGDTC".
		/// Input with no leading '$', with no '=', or in the form "$=" gives an empty string.
		/// </summary>
		public static string GetCommandkey( string data )
		{
			string Values = GetCommandValue( data );
			string Result = "";
			if ( ( data.Length > 0 ) && ( data[0] == '$' ) )
			{
				int Pos	= data.IndexOf( "=" );
				if ( Pos > 1 )
				{
					Result = data.Substring(1, Pos-1 );
					return Result;
				}
			}
			return "";
		}
		/// <summary>
		/// Returns the text after the first '=' up to a CR that comes after it and is followed
		/// directly by LF. Any other layout gives an empty string.
		/// </summary>
		public static string GetCommandValue( string data )
		{
			string Result = "";
			int Splter	= data.IndexOf("=");
			byte[]	CR = {13};
			byte[]	LF = {10};
			int PosCR	= data.IndexOf( TByteArray.ConvertToString(CR) );
			int PosLF	= data.IndexOf( TByteArray.ConvertToString(LF) );

			if ( ( PosCR > Splter ) && ( PosCR + 1 == PosLF ) )
			{
				// ++Splter runs before the length argument is evaluated, so the length is measured
				// from the index after '='. In "$OBDGDTC=2\r\n", '=' is at 8 and CR is at 10,
				// which gives Substring(9, 1) = "2".
				Result = data.Substring( ++Splter, PosCR - Splter );
				return Result;
			}
			else
				return "";
		}
	}
	#endregion
	#region Header - System
	public class TU1_Header_System : TU1_Header
	{
		EErrorType		FErrorType;
		public EErrorType ErrorType
		{
			get
			{
				return FErrorType;
			}
		}

		/// <summary>
		/// The first byte picks the error kind: 1 is connection, 2 is communication, 3 is message.
		/// Any other value leaves the kind as none.
		/// </summary>
		public TU1_Header_System( byte[] data )
		{
			FHeadeType	= EHeadeType.U1_System;
			switch ( data[0] )
			{
				case 1:
					FErrorType	= EErrorType.Connection;
					break;
				case 2:
					FErrorType	= EErrorType.Communication;
					break;
				case 3:
					FErrorType	= EErrorType.Message;
					break;
				default:
					break;
			}
		}

		#region Implement
		public override int GetHeadSize()
		{
			return 0;
		}
		/// <summary>
		/// System frames are always error responses, whatever their error kind.
		/// </summary>
		public override TMsgType GetMsgType()
		{
			return new TU1_MsgType( EMsgType.U1_ErrorResponse );
		}
		public override byte[] DataToBytes()
		{
			return new byte[0];
		}
		public override string DataToString()
		{
			return "";
		}
		#endregion
	}
	#endregion
	#region Header - Console
	public class TU1_Header_Console : TU1_Header
	{
		string FMsg;
		public TU1_Header_Console(byte[] msg)
		{
			FHeadeType	= EHeadeType.U1_Console;
			this.FMsg = System.Text.Encoding.Unicode.GetString( msg );
		}

		#region Implement
		public override int GetHeadSize()
		{
			return 0;
		}
		/// <summary>
		/// Fifteen or more comma-separated fields mark a position report. A shorter line, including
		/// an empty one, is a response.
		/// </summary>
		public override TMsgType GetMsgType()
		{
			List<string> Result = TByteArray.divideSring( FMsg, "," );
			if ( Result.Count >= 15 )
			{
				return new TU1_MsgType( EMsgType.U1_PositionMsg );
			}
			else
				return new TU1_MsgType( EMsgType.U1_ResponseMsg );
		}
		public override byte[] DataToBytes()
		{
			return new byte[0];
		}
		public override string DataToString()
		{
			return "";
		}
		#endregion
	}
	#endregion

	#region MsgInfo - U1
	public class TU1_MsgInfo : TMsgInfo
	{
		TU1_Header		FHeaderData;
		/// <summary>
		/// Keeps the raw frame and its connection type and builds the matching header once, at
		/// construction; Header returns that same object.
		/// </summary>
		public TU1_MsgInfo( byte[] data, EMsgConnectionType ConnectionType )
		{
			this.Fmsg					= data;
			this.FConnectionType		= ConnectionType;

			this.FHeaderData			= TU1_Header.GetInstance( data, FConnectionType );
		}
		public TU1_Header Header
		{
			get
			{
				return FHeaderData;
			}
		}
	}
	#endregion
}
