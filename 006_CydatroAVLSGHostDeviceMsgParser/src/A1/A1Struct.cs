/*
 * Plain value structs for A1 protocol payloads: the settings carried by ASCII configuration
 * commands, and the extra fields of position, camera and alert messages. Each DataToString writes
 * the fields as decimal text joined by commas in declaration order, with enums written as their
 * numeric values. Where a struct has CompareTo, it returns a bool that is true only when every
 * field matches, not an ordering. The structs share no state. Their string and array fields
 * default to null, and several DataToString and CompareTo methods dereference them.
 */
using System;
using System.Net;
using Cydatro.AVLS.GHost.DeviceMsgParser;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
	#region  ASCII定位指令的结构体

	#region (ModemID)

	/// <summary>
	/// Holds the modem identifier as an unsigned 64-bit number; DataToString gives its plain
	/// decimal digits with no padding, so 42 becomes "42".
	/// </summary>
	public struct SA1_Command_ModemID
	{
		public ulong ModemID;

		public string DataToString()
		{
			string s = "";
			s += ModemID.ToString();
			return s;
		}

		/// <summary>
		/// Equality test despite its name: it returns true when both ModemID values are equal and
		/// false otherwise, rather than the negative, zero or positive int that IComparable uses.
		/// </summary>
		public bool CompareTo(SA1_Command_ModemID A1_Command_ModemID)
		{
			if (A1_Command_ModemID.ModemID == this.ModemID)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (port)

	/// <summary>
	/// Single port value stored as ulong; it has no CompareTo, and DataToString writes the decimal
	/// number as is.
	/// </summary>
	public struct SA1_Command_Port
	{
		public ulong Port;

		public string DataToString()
		{
			string s = "";
			s += Port.ToString();
			return s;
		}
	}

	#endregion

	#region (IPType)

	public struct SA1_Command_IPType
	{
		public enum EIPType
		{
			UDP = 0,
			TCP = 1
		}

		public EIPType IPType;

		public string DataToString()
		{
			string s = "";
			// The enum is cast to int before formatting, so UDP is sent as "0" and TCP as "1"
			// rather than as the member names.
			s += ((int)IPType).ToString();
			return s;
		}

		public bool CompareTo(SA1_Command_IPType A1_Command_IPType)
		{
			if (A1_Command_IPType.IPType == this.IPType)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (SMSDST)

	public struct SA1_Command_SMSDST
	{
		public string Address;

		public string DataToString()
		{
			string s = "";
			s += Address;
			return s;
		}

		public bool CompareTo(SA1_Command_SMSDST A1_Command_SMSDST)
		{
			// String.CompareTo is a culture-aware, case-sensitive comparison called on the
			// argument's Address. A null Address in the argument throws NullReferenceException,
			// while a null Address on this instance only makes the result false.
			if (A1_Command_SMSDST.Address.CompareTo(this.Address) == 0)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (APN)

	public struct SA1_Command_APN
	{
		public string APN;

		public string UserName;

		public string password;

		public string DataToString()
		{
			string s = "";
			// Fields are written as APN, user name and password with commas between them; empty
			// credentials still leave their commas, so APN "internet" with empty user and password
			// gives "internet,,".
			s = s + APN + ",";
			s = s + UserName + ",";
			s = s + password;
			return s;
		}

		public bool CompareTo(SA1_Command_APN A1_Command_APN)
		{
			// All three strings must compare equal; a null field in the argument throws for the
			// same reason as in SMSDST.
			if (A1_Command_APN.APN.CompareTo(this.APN) == 0 && A1_Command_APN.UserName.CompareTo(this.UserName) == 0 && A1_Command_APN.password.CompareTo(this.password) == 0)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (Netcfg)

	public struct SA1_Command_Netcfg
	{
		public enum ERoamingAllowed
		{
			ALL = 0,
			SMS = 1,
			GPRS = 2,
			None = 3
		}

		public enum EAutoSwitch
		{
			Disable = 0,
			Auto = 1
		}

		public ERoamingAllowed RoamingAllowed;

		public EAutoSwitch AutoSwitch;

		public byte ReduceSMS;

		public string DataToString()
		{
			string s = "";
			// Both enums go out as numbers, so RoamingAllowed GPRS, AutoSwitch Auto and ReduceSMS
			// 0 give "2,1,0".
			s = s + ((int)RoamingAllowed).ToString() + ",";
			s = s + ((int)AutoSwitch).ToString() + ",";
			s = s + ReduceSMS.ToString();
			return s;
		}

		public bool CompareTo(SA1_Command_Netcfg A1_Command_Netcfg)
		{
			if (A1_Command_Netcfg.RoamingAllowed == this.RoamingAllowed && A1_Command_Netcfg.AutoSwitch == this.AutoSwitch && A1_Command_Netcfg.ReduceSMS == this.ReduceSMS)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (HeartBeat)

	public struct SA1_Command_HeartBeat
	{
		public int Period;

		public int SendGPS;

		public int AcquisitionTimeout;

		public string DataToString()
		{
			string s = "";
			// Period, SendGPS and AcquisitionTimeout are written in that order; this struct has no
			// CompareTo.
			s = s + Period.ToString() + ",";
			s = s + SendGPS.ToString() + ",";
			s = s + AcquisitionTimeout.ToString();
			return s;
		}
	}
	#endregion

	#region (Hosts)

	public struct SA1_Command_Hosts
	{
		public int Index;

		public int FQDN;

		public IPAddress IPAddress;

		public ushort Port;

		public string DataToString()
		{
			string s = "";
			s = s + Index.ToString() + ",";
			s = s + FQDN.ToString() + ",";
			// IPAddress.ToString is called on the field, so an unset (null) address throws; a set
			// address is written in its standard text form between FQDN and Port.
			s = s + IPAddress.ToString() + ",";
			s = s + Port.ToString();
			return s;
		}

		public bool CompareTo(SA1_Command_Hosts A1_Command_Hosts)
		{
			// Addresses are compared by their text form, so two separately created IPAddress
			// objects for the same address still match; Index, FQDN and Port must also be equal.
			if (A1_Command_Hosts.Index == this.Index && A1_Command_Hosts.FQDN == this.FQDN && A1_Command_Hosts.IPAddress.ToString().CompareTo(this.IPAddress.ToString()) == 0 && A1_Command_Hosts.Port == this.Port)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (Getpds)

	public struct SA1_Command_Getpds
	{
		public int Option;

		public int Duration;

		public byte Year;

		public byte Month;

		public byte Day;

		public byte Hour;

		public byte Minute;

		public string DataToString()
		{
			string s = "";
			// Seven fields follow in the order Option, Duration, Year, Month, Day, Hour, Minute,
			// each written in decimal without zero padding, so Month 3 is "3", not "03".
			s = s + Option.ToString() + ",";
			s = s + Duration.ToString() + ",";
			s = s + Year.ToString() + ",";
			s = s + Month.ToString() + ",";
			s = s + Day.ToString() + ",";
			s = s + Hour.ToString() + ",";
			s = s + Minute.ToString();
			return s;
		}
	}
	#endregion

	#region (PDSR)

	public struct SA1_Command_PDSR
	{
		public byte Mode;

		public int MinimumTime;

		public int Distance;

		public byte HeadingChange;

		public byte Destination;

		public byte Schedule;

		public int Delay;

		public int TimeMultiplier;

		public byte IgnoreGPS;

		public string DataToString()
		{
			string s = "";
			// Nine values are emitted in the order Mode, MinimumTime, Distance, HeadingChange,
			// Destination, Schedule, Delay, TimeMultiplier, IgnoreGPS; no names are written, so
			// position is the only thing that tells them apart.
			s = s + Mode.ToString() + ",";
			s = s + MinimumTime.ToString() + ",";
			s = s + Distance.ToString() + ",";
			s = s + HeadingChange.ToString() + ",";
			s = s + Destination.ToString() + ",";
			s = s + Schedule.ToString() + ",";
			s = s + Delay.ToString() + ",";
			s = s + TimeMultiplier.ToString() + ",";
			s = s + IgnoreGPS.ToString();
			return s;
		}

		public bool CompareTo(SA1_Command_PDSR A1_Command_PDSR)
		{
			// True only when all nine fields are equal.
			if (A1_Command_PDSR.Mode == this.Mode && A1_Command_PDSR.MinimumTime == this.MinimumTime && A1_Command_PDSR.Distance == this.Distance && A1_Command_PDSR.HeadingChange == this.HeadingChange && A1_Command_PDSR.Destination == this.Destination && A1_Command_PDSR.Schedule == this.Schedule && A1_Command_PDSR.Delay == this.Delay && A1_Command_PDSR.TimeMultiplier == this.TimeMultiplier && A1_Command_PDSR.IgnoreGPS == this.IgnoreGPS)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (GF)

	public struct SA1_Command_GF
	{
		public int Index;

		public int Type;

		public float Latitude1;

		public float Longitude1;

		public int Entry_Radius;

		public int Exit_Radius;

		public float Latitude2;

		public float Longitude2;

		public int MinMovement;

		public int Delay;

		public string DataToString()
		{
			string s = "";
			s = s + Index.ToString() + ",";
			s = s + Type.ToString() + ",";
			// float.ToString() follows the current thread culture, so the decimal separator
			// written for latitude and longitude depends on that culture.
			s = s + Latitude1.ToString() + ",";
			s = s + Longitude1.ToString() + ",";
			s = s + Entry_Radius.ToString() + ",";
			s = s + Exit_Radius.ToString() + ",";
			s = s + Latitude2.ToString() + ",";
			s = s + Longitude2.ToString() + ",";
			s = s + MinMovement.ToString() + ",";
			s = s + Delay.ToString();
			return s;
		}

		public bool CompareTo(SA1_Command_GF A1_Command_GF)
		{
			// Coordinates use exact float equality, so values that differ only in the last bit do
			// not match; all ten fields are checked, in a different order than DataToString writes
			// them.
			if (A1_Command_GF.Index == this.Index && A1_Command_GF.Type == this.Type && A1_Command_GF.Latitude1 == this.Latitude1 && A1_Command_GF.Latitude2 == this.Latitude2 && A1_Command_GF.Longitude1 == this.Longitude1 && A1_Command_GF.Longitude2 == this.Longitude2 && A1_Command_GF.Entry_Radius == this.Entry_Radius && A1_Command_GF.Exit_Radius == this.Exit_Radius && A1_Command_GF.MinMovement == this.MinMovement && A1_Command_GF.Delay == this.Delay)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (GFEN)

	public struct SA1_Command_GFEN
	{
		public int Index;

		public int Option;

		public int Action;

		public int Schedule;

		public int Forceconnection;

		public string DataToString()
		{
			string s = "";
			// Written as Index, Option, Action, Schedule, Forceconnection.
			s = s + Index.ToString() + ",";
			s = s + Option.ToString() + ",";
			s = s + Action.ToString() + ",";
			s = s + Schedule.ToString() + ",";
			s = s + Forceconnection.ToString();
			return s;
		}

		public bool CompareTo(SA1_Command_GFEN A1_Command_GFEN)
		{
			if (A1_Command_GFEN.Index == this.Index && A1_Command_GFEN.Option == this.Option && A1_Command_GFEN.Action == this.Action && A1_Command_GFEN.Schedule == this.Schedule && A1_Command_GFEN.Forceconnection == this.Forceconnection)
				return true;
			else
				return false;
		}
	}
	#endregion

	#region (GetCAM )

	public struct SA1_Command_GetCAM
	{
		public byte CameraID;

		public byte mode;

		public byte ImageSize;

		public byte PackageNum;

		public string DataToString()
		{
			string s = "";
			// Four byte values in the order CameraID, mode, ImageSize, PackageNum; there is no
			// CompareTo.
			s = s + CameraID.ToString() + ",";
			s = s + mode.ToString() + ",";
			s = s + ImageSize.ToString() + ",";
			s = s + PackageNum.ToString();
			return s;
		}
	}
	#endregion

	#region (Fuel)

	public struct SA1_Command_Fuel
	{
		public int Time;

		public bool Enable;

		public string DataToString()
		{
			string s = "";
			// bool.ToString writes "True" or "False", not 1 or 0, after the Time value.
			s = s + Time.ToString() + ",";
			s = s + Enable.ToString() + ",";
			return s;
		}
	}
	#endregion
	#endregion


	#region 其他命令

	#region (CCD 照片消息 返回 )

	/// <summary>
	/// One received camera data package: header numbers, the raw bytes of that package and a
	/// checksum byte, none of which is checked here.
	/// </summary>
	public struct SA1_PosCommand_CCD
	{
		public byte CameraID;

		public ushort TotalDataLength;

		public ushort PackageNumber;

		public ushort PackageDataLength;

		public byte[] CameraData;

		public byte CheckSum;

		public string DataToString()
		{
			string s = "";
			s = s + CameraID.ToString() + ",";
			s = s + TotalDataLength.ToString() + ",";
			s = s + PackageNumber.ToString() + ",";
			s = s + PackageDataLength.ToString() + ",";
			// The binary payload becomes Base64 text so it can sit in a comma-separated string;
			// bytes 1, 2, 3 give "AQID", and a null CameraData makes Convert.ToBase64String throw
			// ArgumentNullException.
			s = s + Convert.ToBase64String(CameraData) + ",";
			s = s + CheckSum.ToString();
			return s;
		}
	}
	#endregion

	#region (CCD 照片消息 自己定 )

	/// <summary>
	/// Pairs a camera ID with image bytes; DataToString writes only the camera ID and leaves the
	/// Image bytes out.
	/// </summary>
	public struct SA1_PosCommand_CCDOutput
	{
		public byte CameraID;

		public byte[] Image;

		public string DataToString()
		{
			string s = "";
			s += CameraID.ToString();
			return s;
		}
	}
	#endregion

	#region (Heartbeat ▲)

	public struct SA1_PosCommand_Heartbeat
	{
		public byte RTCHour;

		public byte RTCMinute;

		public byte RTCSeconds;

		public byte RTCYear;

		public byte RTCMonth;

		public byte RTCDay;

		public string DataToString()
		{
			string s = "";
			// Time fields come first, then the date: hour, minute, seconds, year, month, day, each
			// in decimal without padding.
			s = s + RTCHour.ToString() + ",";
			s = s + RTCMinute.ToString() + ",";
			s = s + RTCSeconds.ToString() + ",";
			s = s + RTCYear.ToString() + ",";
			s = s + RTCMonth.ToString() + ",";
			s = s + RTCDay.ToString();
			return s;
		}
	}

	#endregion

	#region (GeoFence ▲)

	public struct SA1_ExtPositionMsg_GeoFence
	{
		public byte GeoFenceIndex;

		public string DataToString()
		{
			string s = "";
			s += GeoFenceIndex.ToString();
			return s;
		}
	}
	#endregion

	#region (RFID  ▲)

	public struct SA1_ExtPositionMsg_RFID
	{
		public string RFID;

		public string DataToString()
		{
			string s = "";
			// ToString on a string returns it unchanged; a null RFID throws
			// NullReferenceException.
			s += RFID.ToString();
			return s;
		}
	}
	#endregion

	#region (FUEL 油量 ▲)

	public struct SA1_ExtPositionMsg_FUEL
	{
		public ushort Frequency;

		public ushort Temperature;

		public ushort TankLevel;

		public string DataToString()
		{
			string s = "";
			s = s + Frequency.ToString() + ",";
			s = s + Temperature.ToString() + ",";
			s = s + TankLevel.ToString();
			return s;
		}
	}
	#endregion

	#region (BarCode  ▲)

	public struct SA1_ExtPositionMsg_BarCode
	{
		public string BarCode;

		public string DataToString()
		{
			string s = "";
			s += BarCode.ToString();
			return s;
		}
	}
	#endregion

	#region (EngineAlert  ▲)

	public struct SA1_ExtPositionMsg_EngineAlert
	{
		public ushort ExtVoltage;

		public string DataToString()
		{
			string s = "";
			s += ExtVoltage.ToString();
			return s;
		}
	}
	#endregion

	#region (SpeedAlert  ▲)

	public struct SA1_ExtPositionMsg_SpeedAlert
	{
		public ushort MaxSpeed;

		public ushort AvgSpeed;

		public ushort Duration;

		public string DataToString()
		{
			string s = "";
			s = s + MaxSpeed.ToString() + ",";
			s = s + AvgSpeed.ToString() + ",";
			s = s + Duration.ToString();
			return s;
		}
	}
	#endregion

	#region (PowerAlert  ▲)

	public struct SA1_ExtPositionMsg_PowerAlert
	{
		public ushort MainVoltage;

		public ushort BatteryVoltage;

		public string DataToString()
		{
			string s = "";
			s = s + MainVoltage.ToString() + ",";
			s = s + BatteryVoltage.ToString() + ",";
			return s;
		}
	}
	#endregion

	#region (ImpactDetectedAlert  ▲)

	public struct SA1_ExtPositionMsg_ImpactDetectedAlert
	{
		/// <summary>
		/// Axis readings are signed bytes in the range -128 to 127, so negative values keep their
		/// minus sign; -5 is written as "-5".
		/// </summary>
		public sbyte XAsis;

		public sbyte YAsis;

		public sbyte ZAsis;

		public string DataToString()
		{
			string s = "";
			s = s + XAsis.ToString() + ",";
			s = s + YAsis.ToString() + ",";
			s = s + ZAsis.ToString();
			return s;
		}
	}
	#endregion

	#region (Idle  ▲)

	public struct SA1_ExtPositionMsg_Idle
	{
		public ushort IdleDuration;

		public string DataToString()
		{
			string s = "";
			s += IdleDuration.ToString();
			return s;
		}
	}
	#endregion

	#region (CanBox 信息 ▲)

	public struct SA1_ExtPositionMsg_CanBox
	{

		public ushort VehicleSpeedSensor;

		public ushort EngineRPM;

		/// <summary>
		/// Signed 16-bit, so temperatures below zero are written with a minus sign, unlike the
		/// unsigned fields around it.
		/// </summary>
		public short EngineCoolantTemperature;

		public ushort VehicleVoltage;

		public uint TotalMileage;

		public string[] MILCode;

		public string DataToString()
		{
			string s = "";
			s = s + VehicleSpeedSensor.ToString() + ",";
			s = s + EngineRPM.ToString() + ",";
			s = s + EngineCoolantTemperature.ToString() + ",";
			s = s + VehicleVoltage.ToString() + ",";
			s = s + TotalMileage.ToString() + ",";
			// Non-null, non-empty codes are appended after the mileage field, separated by ";",
			// and null or empty entries are skipped, so {"P0100", null, "P0200"} gives
			// "P0100;P0200". MILCode itself must be non-null because its Length is read.
			for (int i = 0; i < MILCode.Length; i++)
			{
				if (MILCode[i] != null && MILCode[i] != "")
				{
					if (i != 0)
						s += ";";
					s += MILCode[i];
				}
			}
			return s;
		}
	}
	#endregion
	#endregion
}
