/*
 * Turns device replies into typed objects. Each AT response class decodes its bytes as ASCII in
 * the constructor and hands the text to a static Parser, which drops a leading '$', takes the
 * value after the key and fills a settings struct, or an OK/ERROR flag plus the command it refers
 * to. For position reports, MakePositionMsg reads the message ID from comma field 8 and picks a
 * subclass. Its constructor runs paser: the GPS base fills the common fields, then the override
 * builds extension data from the same bytes.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
	#region ATResponseMessages command message definition. {ATResponse}
	public class TU1EPA_ATResponseMsg_IPType : TU1EPA_ATResponseMsg
	{
		private SU1EPA_Command_IPType BaseData;

		/// <summary>
		/// Parsing runs inside the constructor, so malformed text throws from here and no object is
		/// returned; the other response classes work the same way.
		/// </summary>
		public TU1EPA_ATResponseMsg_IPType(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			MsgInfo=msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1EPA_IPType;

			string cmdstr = "";

			cmdstr=System.Text.Encoding.ASCII.GetString(data);
			BaseData = Parser(cmdstr);
		}

		public override string DataToString()
		{
			string s = "";
			s += BaseData.DataToString();
			return s;
		}

		public SU1EPA_Command_IPType DataToStruct()
		{SU1EPA_Command_IPType data;
			data = BaseData;
			return data;
		}

		/// <summary>
		/// The value must be a decimal integer. It is cast to EIPType without a range check, so a
		/// number outside the enum is kept as that raw value.
		/// </summary>
		public static SU1EPA_Command_IPType Parser(string ATCommand)
		{
			SU1EPA_Command_IPType data;
			if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
				TByteArray.CutString(ref ATCommand, 1);

			string command = GetCommandValue(ATCommand);
			data = new SU1EPA_Command_IPType();
			data.IPType =(SU1EPA_Command_IPType.EIPType) int.Parse(command);
			return data;
		}

	}
	public class TU1EPA_ATResponseMsg_SMSDST : TU1EPA_ATResponseMsg
	{
		private SU1EPA_Command_SMSDST BaseData;

		public TU1EPA_ATResponseMsg_SMSDST(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			MsgInfo=msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1EPA_SMSDST;

			string cmdstr = "";

			cmdstr=System.Text.Encoding.ASCII.GetString(data);
			BaseData = Parser(cmdstr);
		}

		public override string DataToString()
		{
			string s = "";
			s += BaseData.DataToString();
			return s;
		}

		public SU1EPA_Command_SMSDST DataToStruct()
		{SU1EPA_Command_SMSDST data;
			data = BaseData;
			return data;
		}

		/// <summary>
		/// The value string from GetCommandValue is stored as the address without being split.
		/// </summary>
		public static SU1EPA_Command_SMSDST Parser(string ATCommand)
		{
			SU1EPA_Command_SMSDST data;
			if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
				TByteArray.CutString(ref ATCommand, 1);

			string command = GetCommandValue(ATCommand);
			data = new SU1EPA_Command_SMSDST();
			data.Address = command;
			return data;
		}

	}
	public class TU1EPA_ATResponseMsg_NetConfig : TU1EPA_ATResponseMsg
	{
		private SU1EPA_Command_Netcfg BaseData;

		public TU1EPA_ATResponseMsg_NetConfig(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			MsgInfo=msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1EPA_NetConfig;

			string cmdstr = "";

			cmdstr=System.Text.Encoding.ASCII.GetString(data);
			BaseData = Parser(cmdstr);
		}

		public override string DataToString()
		{
			string s = "";
			s += BaseData.DataToString();
			return s;
		}

		public SU1EPA_Command_Netcfg DataToStruct()
		{SU1EPA_Command_Netcfg data;
			data = BaseData;
			return data;
		}

		/// <summary>
		/// Needs at least three comma fields, in the order roaming, auto-switch, reduce-SMS. With
		/// fewer, the struct keeps the values its constructor gave it; extra fields are ignored.
		/// Example: "1,0,2" gives RoamingAllowed 1, AutoSwitch 0, ReduceSMS 2.
		/// </summary>
		public static SU1EPA_Command_Netcfg Parser(string ATCommand)
		{
			SU1EPA_Command_Netcfg data;
			if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
				TByteArray.CutString(ref ATCommand, 1);

			string command = GetCommandValue(ATCommand);
			data = new SU1EPA_Command_Netcfg();
			List<string> stringlist;
			stringlist = TByteArray.divideSring(command, ",");
			if (stringlist.Count >= 3)
			{
				data.RoamingAllowed = (SU1EPA_Command_Netcfg.ERoamingAllowed)int.Parse(stringlist[0]);
				data.AutoSwitch = (SU1EPA_Command_Netcfg.EAutoSwitch)int.Parse(stringlist[1]);
				data.ReduceSMS = byte.Parse(stringlist[2]);
			}

			return data;
		}

	}
	public class TU1EPA_ATResponseMsg_APN : TU1EPA_ATResponseMsg
	{
		private SU1EPA_Command_APN BaseData;

		public TU1EPA_ATResponseMsg_APN(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			MsgInfo=msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1EPA_APN;

			string cmdstr = "";

			cmdstr=System.Text.Encoding.ASCII.GetString(data);
			BaseData = Parser(cmdstr);
		}

		public override string DataToString()
		{
			string s = "";
			s += BaseData.DataToString();
			return s;
		}

		public SU1EPA_Command_APN DataToStruct()
		{SU1EPA_Command_APN data;
			data = BaseData;
			return data;
		}

		public static SU1EPA_Command_APN Parser(string ATCommand)
		{
			SU1EPA_Command_APN data;
			if ((ATCommand.Length > 1) && (ATCommand[0].Equals('$')))
				TByteArray.CutString(ref ATCommand, 1);
			
			string command = GetCommandValue(ATCommand);
			data = new SU1EPA_Command_APN();
			// Starting from empty strings means a reply with fewer than three fields still yields
			// non-null APN, user name and password.
			data.APN="";
			data.password="";
			data.UserName="";
			string[] cmds = command.Split(',');
			List<string> stringlist;
			stringlist = TByteArray.divideSring(command, ",");

			if (stringlist.Count >= 3)
			{
				data.APN = stringlist[0];
				data.UserName = stringlist[1];
				data.password = stringlist[2];
			}

			return data;
		}

	}
	public class TU1EPA_ATResponseMsg_OBDGDTC : TU1EPA_ATResponseMsg
	{
		private SU1EPA_Command_OBDGDTC[] BaseData;

		public TU1EPA_ATResponseMsg_OBDGDTC(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			MsgInfo=msginfo;
			Fmsg = data;
			CommandType = ECommandType.U1EPA_OBDGDTC;

			string cmdstr = "";

			cmdstr=System.Text.Encoding.ASCII.GetString(data);
			BaseData = Parser(cmdstr);
		}

		public override string DataToString()
		{
			string s = "";
			foreach (SU1EPA_Command_OBDGDTC obddata in BaseData)
			{
				s += obddata.DataToString();
			}
			return s;
		}

		public SU1EPA_Command_OBDGDTC[] DataToStruct()
		{
			return BaseData;
		}


		/// <summary>
		/// The reply is split into lines on Environment.NewLine with empty lines dropped, and only
		/// the second line is used. Its first field is a count of codes, clamped between 0 and the
		/// number of fields after it. So "3,0133,4101" gives two codes rather than reading a
		/// missing third. With fewer than two lines the result is an empty array.
		/// </summary>
		public static SU1EPA_Command_OBDGDTC[] Parser(string ATCommand)
		{
			SU1EPA_Command_OBDGDTC[] data = new SU1EPA_Command_OBDGDTC[0];

			string[] commands = ATCommand.Split(new string[1]{Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries);
			if (commands.Length >= 2)
			{
				string command = GetCommandValue(commands[1]);
				
				string[] cmds = command.Split(',');
				int count = int.Parse(cmds[0]);
				if (count < 0)
					count = 0;
				if (count > cmds.Length - 1)
					count = cmds.Length - 1;
				data = new SU1EPA_Command_OBDGDTC[count];
				for (int i = 0; i < data.Length; i++)
				{
					data[i].DTC = cmds[i + 1];
					data[i].TroubleCode = GetTroubleCode(data[i].DTC);
				}
			}
			return data;
		}



		/// <summary>
		/// DTC must decode to exactly two bytes, otherwise "" is returned. The 2-bit field at bit 6
		/// of the first byte picks P, C, B or U, and the 2-bit field at bit 4 gives a decimal
		/// digit. The three remaining nibbles follow as hex digits: bytes 0x01,0x33 give P0133, and
		/// 0x41,0x23 give C0123.
		/// </summary>
		public static string GetTroubleCode(string DTC)
		{
			string tc="";
			byte[] bytevalues=TByteArray.ConverHexToBytes(DTC);
			if (bytevalues.Length == 2)
			{
				switch(TByteArray.GetBitFromValue((int)bytevalues[0],6,2))
				{
					case 0:
						tc="P";
						break;
					case 1:
						tc="C";
						break;
					case 2:
						tc="B";
						break;
					case 3:
						tc="U";
						break;
					default:
						break;
				}
				tc+=TByteArray.GetBitFromValue((int)bytevalues[0],4,2).ToString();
				tc+=TByteArray.GetBitFromValue((int)bytevalues[0],0,4).ToString("X");
				tc+=TByteArray.GetBitFromValue((int)bytevalues[1],4,4).ToString("X");
				tc+=TByteArray.GetBitFromValue((int)bytevalues[1],0,4).ToString("X");
			}
			else
				return "";
			return tc;
		}

	}


	public class TU1EPA_ATResponseMsg_CommandResult : TU1EPA_ATResponseMsg
	{
		public enum EResult { Error, OK }
		/// <summary>
		/// Starts as Error. A reply whose first token lacks exactly one ':' split, or whose prefix
		/// is neither OK nor ERROR, therefore reports Error.
		/// </summary>
		private EResult FResult = EResult.Error;
		private ECommandType FResultCommandType;
		private string BaseData;

		public EResult CommandResult
		{
			get{return FResult;}
		}
		public ECommandType ResultCommand
		{
			get{return FResultCommandType;}
		}

		public TU1EPA_ATResponseMsg_CommandResult(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			MsgInfo=msginfo;
			Fmsg = data;
			CommandType = ECommandType.CommandResult;

			string cmdstr = "";

			cmdstr=System.Text.Encoding.ASCII.GetString(data);
			BaseData = cmdstr;
			Parser(cmdstr,ref FResult,ref FResultCommandType);
		}


		/// <summary>
		/// Splits on spaces and commas and examines only the first token, which must split on ':'
		/// into exactly two parts. "OK:ABC,..." sets Result to OK and CommandType to
		/// GetCommandType("ABC"). Matching is case-sensitive, and an unknown prefix leaves Result
		/// unchanged but still sets CommandType. The text must contain at least one non-separator
		/// character, because cmds[0] is read unconditionally.
		/// </summary>
		public static void Parser(string ATCommand, ref EResult Result, ref ECommandType CommandType)
		{
			char[] seps=new char[2]{' ',','}; 
			string[] cmds;

			cmds = ATCommand.Split(seps, StringSplitOptions.RemoveEmptyEntries);
			string s = cmds[0];
			string[] codes = s.Split(new string[1] {":"},StringSplitOptions.RemoveEmptyEntries);
			if (codes.Length == 2)
			{
				switch (codes[0])
				{
					case "OK" :
					{
						Result=EResult.OK;
						break;
					}
					case "ERROR" :
					{
						Result=EResult.Error;
						break;
					}
					default :
					{
						break;
					}
				}
				CommandType = TU1EPA_MsgParse.GetCommandType(codes[1]);
			}


		}
		public override string DataToString()
		{
			return BaseData;
		}

	}
	#endregion


	#region PositionMessages command message definition. {PositionMsg}
	/// <summary>
	/// Shared base for position reports: it holds the modem and message IDs and the factory that
	/// routes raw bytes to a subclass.
	/// </summary>
	public abstract class TU1EPA_PositionMsg : TBaseMsg
	{

		protected ulong  FModemID;
		protected ushort FMessageID;
		protected EPositionMsg_MsgType FPosMsgType;
		public TU1EPA_PositionMsg()
		{
		}
		public ulong ModemID
		{
			get{ return FModemID;}
			set{FModemID=value;}
		}

		public ushort MessageID
		{
			get{ return FMessageID;}
			set{FMessageID=value;}
		}
		public EPositionMsg_MsgType PosMsgType
		{
			get{return FPosMsgType;}
		}
		/// <summary>
		/// Decodes as ASCII for tcp and udp and as UTF-16 (Encoding.Unicode) for sms and console;
		/// any other connection type leaves the text empty. Field 8 of the comma-split text is
		/// parsed as decimal, so "161" there gives 161 = 0xa1. Fewer than 14 fields returns 0.
		/// </summary>
		public static UInt16 GetMessageID(byte[] data, EMsgConnectionType conntype)
		{
			string cmdstr = "";
			switch (conntype)
			{
				case EMsgConnectionType.tcp:
				case EMsgConnectionType.udp:
				{
					cmdstr=System.Text.Encoding.ASCII.GetString(data);
					break;
				}
				case EMsgConnectionType.sms:
				case EMsgConnectionType.console:
				{
					cmdstr=System.Text.Encoding.Unicode.GetString(data);
					break;
				}
			}

			List<string> stringlist;
			stringlist = TByteArray.divideSring(cmdstr,",");
			if (stringlist.Count >= 14)
			{
				return UInt16.Parse(stringlist[8]);
			}
			else
				return 0;
		}

		/// <summary>
		/// Case labels mix hex and decimal: 0x12C–0x131 are 300–305, while 320–329 are written in
		/// decimal. IDs not listed, such as 326 or 328, fall to the default plain position report.
		/// The 0 returned for messages too short to hold an ID also ends up there.
		/// </summary>
		public static TU1EPA_PositionMsg MakePositionMsg(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			ushort MessageID = GetMessageID(data, msginfo.ConnectionType);
			switch(MessageID)
			{
				case 0x00:
				case 0x01:
				case 0x02:
					return new TU1EPA_PositionMsg_MsgPos(msginfo,data);
				case 0x15:
					return new TU1EPA_PositionMsg_RFID(msginfo,data);
				
				case 0x23:
				case 0x24:
					return new TU1EPA_PositionMsg_BarCode(msginfo,data);

				case 0xa1:
					return new TU1EPA_PositionMsg_EngineAlert(msginfo,data);
				case 0xa2:
				case 0xa3:
					return new TU1EPA_PositionMsg_SpeedAlert(msginfo,data);

				case 0xa6:
				case 0xa7:
				case 0xa8:
				case 0xa9:
				case 0xaf:
					return new TU1EPA_PositionMsg_PowerAlert(msginfo,data);

				case 0xb4:
				case 0xb5:
				case 0xb6:
					return new TU1EPA_PositionMsg_ImpactDetectedAlert(msginfo,data);

				case 0xb7:
				case 0xb8:
					return new TU1EPA_PositionMsg_Idle(msginfo,data);

				case 0xa4:
				case 0xa5:
					return new TU1EPA_PositionMsg_Geofence(msginfo,data);
				case 0xc3:
					return new TU1EPA_PositionMsg_FUEL(msginfo,data);
				case 0xc6:
					return new TU1EPA_PositionMsg_BackDistance(msginfo,data);
					
				case 0x12C:
					return new TU1EPA_PositionMsg_J1979(msginfo,data);
				case 0x12d:
					return new TU1EPA_PositionMsg_J1939_301(msginfo,data);
				case 0x12e:
					return new TU1EPA_PositionMsg_J1939_302(msginfo,data);
				case 0x12f:
					return new TU1EPA_PositionMsg_J1939_303(msginfo,data);
				case 0x130:
					return new TU1EPA_PositionMsg_J1939_304(msginfo,data);
				case 0x131:
					return new TU1EPA_PositionMsg_J1939_305(msginfo,data);
				case 320:
					return new TU1EPA_PositionMsg_OBDDTC(msginfo,data);
				case 321:
					return new TU1EPA_PositionMsg_OBDRPM(msginfo,data);
				case 322:
					return new TU1EPA_PositionMsg_OBDECT(msginfo,data);
				case 323:
					return new TU1EPA_PositionMsg_OBDPDL(msginfo,data);
				case 324:
					return new TU1EPA_PositionMsg_OBDLFL(msginfo,data);
				case 325:
					return new TU1EPA_PositionMsg_OBDAFE(msginfo,data);
				case 327:
					return new TU1EPA_PositionMsg_OBDTFU(msginfo,data);
				case 329:
					return new TU1EPA_PositionMsg_OBDJAD(msginfo,data);
				default :
					return new TU1EPA_PositionMsg_MsgPos(msginfo,data);
			}
		}
	}
	/// <summary>
	/// Holds the fifteen fields common to the GPS reports. Subclasses run paser from their
	/// constructors and add their own extension data.
	/// </summary>
	public abstract class TU1EPA_PositionMsg_GPS : TU1EPA_PositionMsg
	{
		private	DateTime FGPSTime;
		private float FLatitude;
		private float FLongitude;
		private int FAltitude;
		private float FSpeed;
		private float FDirection;
		private byte FSatellites;
		/// <summary>
		/// These I/O, analog, RTC and odometer fields are public and can be written directly,
		/// unlike the private GPS fields above.
		/// </summary>
		public byte FIOInput;
		public byte FIOOutput;
		public float FAnalogInput1;
		public float FAnalogInput2;
		public DateTime FRTCTime;
		public int FOdometer;

		public TU1EPA_PositionMsg_GPS()
		{
			FPosMsgType = EPositionMsg_MsgType.GPSMsg;
		}
		/// <summary>
		/// Objects made here have parsed nothing, so their fields hold defaults until set, for
		/// example through Import. Report types other than Position and GeoFence give null.
		/// </summary>
		public static TU1EPA_PositionMsg_GPS GetInstance(EMsgReportType ReportType)
		{
			switch (ReportType)
			{
				case EMsgReportType.Position :
					return new TU1EPA_PositionMsg_MsgPos();
				case EMsgReportType.GeoFence :
					return new TU1EPA_PositionMsg_Geofence();
				default :
					return null;
			}
		}
		/// <summary>
		/// Decodes with Encoding.Default, not the ASCII/UTF-16 choice made in GetMessageID. A
		/// leading '$' marks a keyed reply, so only its value part is kept. Needs at least 15 comma
		/// fields; with fewer, every field stays at its default while MsgInfo is still set. The
		/// body must be non-empty, since cmdstr[0] is read first.
		/// </summary>
		protected virtual void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
		{
			MsgInfo=msginfo;
			string cmdstr;
			cmdstr=System.Text.Encoding.Default.GetString(bodyData);
			if (cmdstr[0] == '$')
			{
				cmdstr = TU1EPA_ATResponseMsg.GetCommandValue(cmdstr);
			}
			List<string> stringlist;
			stringlist = TByteArray.divideSring(cmdstr,",");
			if (stringlist.Count >= 15)
			{
				// Fields 0–3 and 13 are parsed without an empty check, so they must be present.
				// Longitude comes before latitude in the field order.
				FModemID = UInt64.Parse(stringlist[0]);
				FGPSTime = TByteArray.ConvertStringToDateTime(stringlist[1]);
				FLongitude = float.Parse(stringlist[2]);
				FLatitude = float.Parse(stringlist[3]);
				
				// For optional fields, an empty string becomes 0 instead of a parse error. Field 8
				// is the same message ID that GetMessageID read.
				if (stringlist[4] != "")
					FSpeed=float.Parse(stringlist[4]);
				else
					FSpeed=0;

				if (stringlist[5] != "")
					FDirection = float.Parse(stringlist[5]);
				else
					FDirection=0;

				if (stringlist[6] != "")
					FAltitude = int.Parse(stringlist[6]);
				else
					FAltitude=0;

				if (stringlist[7] != "")
					FSatellites = byte.Parse(stringlist[7]);
				else
					FSatellites=0;

				if (stringlist[8] != "")
					FMessageID = ushort.Parse(stringlist[8]);
				else
					FMessageID=0;

				if (stringlist[9] != "")
					FIOInput = byte.Parse(stringlist[9]);
				else
					FIOInput=0;

				if (stringlist[10] != "")
					FIOOutput = byte.Parse(stringlist[10]);
				else
					FIOOutput=0;

				if (stringlist[11] != "")
					FAnalogInput1 = float.Parse(stringlist[11]);
				else
					FAnalogInput1=0;

				if (stringlist[12] != "")
					FAnalogInput2 = float.Parse(stringlist[12]);
				else
					FAnalogInput2=0;

				FRTCTime = TByteArray.ConvertStringToDateTime(stringlist[13]);

				if (stringlist[14] != "")
					FOdometer = int.Parse(stringlist[14]);
				else
					FOdometer=0;
			}


		}
		/// <summary>
		/// Returns the whole raw message text from MsgInfo, not a rebuild of the parsed fields.
		/// </summary>
		public override string DataToString()
		{
			return System.Text.Encoding.Default.GetString(MsgInfo.msg);
		}

		/// <summary>
		/// ExtendPosData is left null here; the subclasses override this and attach their extension
		/// object.
		/// </summary>
		public virtual SU1EPA_PositionMsg DataToStruct()
		{
			SU1EPA_PositionMsg data = new SU1EPA_PositionMsg();

			data.ModemID=this.FModemID;
			data.MessageID=this.FMessageID;
			data.GPSTime =this.FGPSTime ;
			data.Latitude =this.FLatitude ;
			data.Longitude =this.FLongitude ;
			data.Altitude =this.FAltitude ;
			data.Speed =this.FSpeed ;
			data.Direction =this.FDirection ;
			data.Odometer =this.FOdometer;
			data.Satellites =this.FSatellites;
			data.IOInput =this.FIOInput;
			data.IOOutput =this.FIOOutput ;
			data.AnalogInput1 =this.FAnalogInput1 ;
			data.AnalogInput2 =this.FAnalogInput2 ;
			data.RTCTime =this.FRTCTime;
			data.ExtendPosData =null;
			return data;
		}

		/// <summary>
		/// Empty in this class, so Import in the subclasses takes over only the extension data and
		/// leaves the GPS fields as they are.
		/// </summary>
		public virtual void Import(SU1EPA_PositionMsg PosData)
		{}

		public virtual byte[] GetBinary()
		{
			return null;
		}


		/// <summary>
		/// Writes a header, then the body from GetBinary. The header holds the transaction ID, the
		/// bytes 0x00 and 0x02, the modem ID, the message ID and the body length, each multi-byte
		/// value written through GetBytesSequela. The parameters FModemID and FMessageID hide the
		/// fields of the same name, so the values passed in are written, not this object's. The
		/// length counts the body only.
		/// </summary>
		public virtual byte[] Get_PositionMsg(UInt16 TransactionID, ulong FModemID, EMessageID FMessageID)
		{
			MemoryStream memStream =  new MemoryStream();
			BinaryWriter writer = new BinaryWriter(memStream);
			
			byte[] bodydata = GetBinary();

			UInt16 msglen = (UInt16)(bodydata.Length);
				
			writer.Write(TByteArray.GetBytesSequela(TransactionID));
			writer.Write((byte)0x00);
			writer.Write((byte)0x02);
			writer.Write(TByteArray.GetBytesSequela(FModemID));
			// The enum value goes through GetHashCode and is cut to 16 bits.
			writer.Write(TByteArray.GetBytesSequela((ushort) FMessageID.GetHashCode()));
			
			writer.Write(TByteArray.GetBytesSequela(msglen));
			writer.Write(bodydata);
			return memStream.ToArray();
		}
	}

	/// <summary>
	/// Plain position report: the GPS fields plus standard extension data parsed from the same
	/// body.
	/// </summary>
	public class TU1EPA_PositionMsg_MsgPos : TU1EPA_PositionMsg_GPS
	{
		private TU1EPA_ExtendPosData_Statnard BaseData;
		public TU1EPA_PositionMsg_MsgPos()
		{

		}
		public TU1EPA_PositionMsg_MsgPos(TU1EPA_MsgInfo msginfo, byte[] bodyData)
		{
			// Parses through the override below, so a new object carries both the GPS fields and
			// the extension.
			paser(msginfo, ref bodyData);
		}
		/// <summary>
		/// Runs the base parse first, then builds the extension from the same raw bytes, so both
		/// views describe one message.
		/// </summary>
		protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
		{
			base.paser(msginfo,ref bodyData);
			BaseData = new TU1EPA_ExtendPosData_Statnard(msginfo,bodyData);
		}

		/// <summary>
		/// Raw message text, a comma, then the extension's own text.
		/// </summary>
		public override string DataToString()
		{
			StringBuilder stringBuilder = new StringBuilder(256);
			stringBuilder.Append(base.DataToString());
			stringBuilder.Append(",");
			stringBuilder.Append(BaseData.DataToString());
			return stringBuilder.ToString();
		}

		public override SU1EPA_PositionMsg DataToStruct()
		{
			SU1EPA_PositionMsg data = base.DataToStruct();
			data.ExtendPosData = BaseData;
			return data;
		}

		/// <summary>
		/// A non-null ExtendPosData must be a TU1EPA_ExtendPosData_Statnard, or the cast throws
		/// InvalidCastException. Null keeps the current extension.
		/// </summary>
		public override void Import(SU1EPA_PositionMsg PosData)
		{
			base.Import (PosData);
			if (PosData.ExtendPosData != null)
			{
				BaseData = (TU1EPA_ExtendPosData_Statnard)PosData.ExtendPosData;
			}
		}


		/// <summary>
		/// Concatenates the base bytes and the extension bytes, in that order.
		/// </summary>
		public override byte[] GetBinary()
		{
			MemoryStream memStream =  new MemoryStream();
			BinaryWriter writer = new BinaryWriter(memStream);

			writer.Write(base.GetBinary());
			writer.Write(BaseData.GetBinary());
			return memStream.ToArray();
		}
	}

	/// <summary>
	/// Geofence report: same flow as the plain position report, with geofence extension data.
	/// </summary>
	public class TU1EPA_PositionMsg_Geofence : TU1EPA_PositionMsg_GPS
	{
		private TU1EPA_ExtendPosData_GeoFence BaseData;
		public TU1EPA_PositionMsg_Geofence()
		{

		}

		public TU1EPA_PositionMsg_Geofence(TU1EPA_MsgInfo msginfo, byte[] bodyData)
		{
			paser(msginfo,ref bodyData);
		}
		protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
		{
			base.paser(msginfo,ref bodyData);
			BaseData = new TU1EPA_ExtendPosData_GeoFence(msginfo,bodyData);
		}

		public override string DataToString()
		{
			StringBuilder stringBuilder = new StringBuilder(256);
			stringBuilder.Append(base.DataToString());
			stringBuilder.Append(",");
			stringBuilder.Append(BaseData.DataToString());
			return stringBuilder.ToString();
		}

		public override SU1EPA_PositionMsg DataToStruct()
		{
			SU1EPA_PositionMsg data = base.DataToStruct();
			data.ExtendPosData = BaseData;
			return data;
		}

		public override void Import(SU1EPA_PositionMsg PosData)
		{
			base.Import (PosData);
			if (PosData.ExtendPosData != null)
			{
				// A non-null value of another extension type makes this cast throw.
				BaseData = (TU1EPA_ExtendPosData_GeoFence)PosData.ExtendPosData;
			}
		}


		public override byte[] GetBinary()
		{
			MemoryStream memStream =  new MemoryStream();
			BinaryWriter writer = new BinaryWriter(memStream);

			writer.Write(base.GetBinary());
			writer.Write(BaseData.GetBinary());
			return memStream.ToArray();
		}
	}

	/// <summary>
	/// RFID report; its extension is decoded with the decoder chosen in RFIDDecorder.
	/// </summary>
	public class TU1EPA_PositionMsg_RFID : TU1EPA_PositionMsg_GPS
	{
		private TU1EPA_ExtendPosData_RFID BaseData;
		public TU1EPA_PositionMsg_RFID()
		{

		}
		public TU1EPA_PositionMsg_RFID(TU1EPA_MsgInfo msginfo, byte[] bodyData)
		{
			paser(msginfo,ref bodyData);
		}
		/// <summary>
		/// Static, so one setting applies to every RFID message parsed afterwards in the process,
		/// not per instance or per connection.
		/// </summary>
		public static ERFIDDecorder RFIDDecorder = ERFIDDecorder.Original;
		protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
		{
			base.paser(msginfo,ref bodyData);
			BaseData = new TU1EPA_ExtendPosData_RFID(msginfo,bodyData, RFIDDecorder);
		}

		public override string DataToString()
		{
			StringBuilder stringBuilder = new StringBuilder(256);
			stringBuilder.Append(base.DataToString());
			stringBuilder.Append(",");
			stringBuilder.Append(BaseData.DataToString());
			return stringBuilder.ToString();
		}

		public override SU1EPA_PositionMsg DataToStruct()
		{
			SU1EPA_PositionMsg data = base.DataToStruct();
			data.ExtendPosData = BaseData;
			return data;
		}

		public override void Import(SU1EPA_PositionMsg PosData)
		{
			base.Import (PosData);
			if (PosData.ExtendPosData != null)
			{
				BaseData = (TU1EPA_ExtendPosData_RFID)PosData.ExtendPosData;
			}
		}


		public override byte[] GetBinary()
		{
			MemoryStream memStream =  new MemoryStream();
			BinaryWriter writer = new BinaryWriter(memStream);

			writer.Write(base.GetBinary());
			writer.Write(BaseData.GetBinary());
			return memStream.ToArray();
		}
	}
	/// <summary>
	/// Fuel report: the same flow again, with fuel extension data.
	/// </summary>
	public class TU1EPA_PositionMsg_FUEL : TU1EPA_PositionMsg_GPS
	{
		private TU1EPA_ExtendPosData_FUEL BaseData;
		public TU1EPA_PositionMsg_FUEL()
		{

		}

		public TU1EPA_PositionMsg_FUEL(TU1EPA_MsgInfo msginfo, byte[] bodyData)
		{
			paser(msginfo,ref bodyData);
		}
		protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
		{
			base.paser(msginfo,ref bodyData);
			BaseData = new TU1EPA_ExtendPosData_FUEL(msginfo,bodyData);
		}

		public override string DataToString()
		{
			StringBuilder stringBuilder = new StringBuilder(256);
			stringBuilder.Append(base.DataToString());
			stringBuilder.Append(",");
			stringBuilder.Append(BaseData.DataToString());
			return stringBuilder.ToString();
		}

		public override SU1EPA_PositionMsg DataToStruct()
		{
			SU1EPA_PositionMsg data = base.DataToStruct();
			data.ExtendPosData = BaseData;
			return data;
		}

		public override void Import(SU1EPA_PositionMsg PosData)
		{
			base.Import (PosData);
			if (PosData.ExtendPosData != null)
			{
				BaseData = (TU1EPA_ExtendPosData_FUEL)PosData.ExtendPosData;
			}
		}


		public override byte[] GetBinary()
		{
			MemoryStream memStream =  new MemoryStream();
			BinaryWriter writer = new BinaryWriter(memStream);

			// Base bytes first, then the fuel extension bytes.
			writer.Write(base.GetBinary());
			writer.Write(BaseData.GetBinary());
			return memStream.ToArray();
		}
	}
	#endregion
}
