/*
 * Declares the numeric code sets of the A1 protocol as enums: command codes, header transports,
 * report message ids, extended position data kinds, message categories, request kinds and report
 * kinds. EPositionMsg_MsgType and PositionCommand take their report members straight from
 * EMessageID, so a report id can be cast between those enums without a lookup table. Members with
 * explicit values keep them if the list is reordered, while members without one are numbered in
 * declaration order.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
	#region Command Type
	/// <summary>
	/// Command codes have gaps between them, so an integer cast to this type can land on no named
	/// member; Enum.IsDefined tells whether it names one.
	/// </summary>
	public enum ECommandType
	{
		none		= 0,
		A1_ModemID	= 1,
		A1_Hosts	= 2,
		A1_IPType	= 4,
		A1_NetConfig= 8,
		A1_HeartBeat=10,
		A1_SMSDST	= 14,
		A1_PDSR		= 28,
		A1_Getpds	= 29,
		A1_GF		= 45,
		A1_GFEN		= 46,
		A1_GetCAM	= 65,
		A1_Fuel		= 67,
		A1_APN		= 68,
		A1_Garmin	= 69,
		A1_IMEI     = 70,
		CommandResult = 98,
		FreeCommand = 99
	}
	#endregion

	#region AVLS Header - Type
	public enum EHeadeType
	{
		none		= 0,
		A1_GPRS		= 1,
		A1_SMS		= 2,
		A1_Console	= 3,
		A1_System	= 4,
	}
	#endregion
	#region MessageID
	/// <summary>
	/// Report ids. All but the last two fit in one byte.
	/// </summary>
	public enum EMessageID
	{
		GetPosition = 0,
		LogPosition = 1,
		TrackingPosition = 2,
		ignitionAlert = 11,
		Input1Alert = 12,
		Input2Alert = 13,
		Input3Alert = 14,
		Input4Alert = 15,
		Input5Alert = 16,
		Input6Alert = 17,
		Input7Alert = 18,
		RFID = 21,
		BarcodeReport = 35,
		PowerUpAlert = 160,
		EngineAlert = 161,
		HighSpeedAlert = 162,
		HighSpeedReport = 163,
		GeoFenceEntryAlert = 164,
		GeoFenceExitAlert = 165,
		MainPowerLowAlert = 166,
		MainPowerFailureAlert = 167,
		BatteryPowerLowAlert = 168,
		BatteryPowerFailureAlret = 169,
		HeartBeat = 171,
		GPSFailureAlert = 172,
		GPSAntennaFailureAlert = 173,
		HomeAlert = 174,
		MainPowerRestoredAlert = 175,
		BatteryPowerRestored = 176,
		TowAlert = 177,
		GPSModuleFailureAlert = 178,
		MotionDetectionAlert = 179,
		ImpactDetectionAlert = 180,
		PreImpactDataAlert = 181,
		PostImpactDataAlert = 182,
		IdleAlert = 183,
		IdleAlertReport = 184,
		AnalogInput1Report = 185,
		AnalogInput2Report = 186,
		MainPowerNormalAlert = 187,
		BackupBatteryNormalAlert = 188,
		Fuel	=195,
		/// <summary>
		/// CCDCameraData and CanBox sit at 0x100 and 0x200, above every byte-sized id, so they
		/// cannot collide with an id read from a single byte.
		/// </summary>
		CCDCameraData = 0x100,
		CanBox = 0x200
	}
	#endregion
	#region ExtendPosDataType
	/// <summary>
	/// Values are implicit, from none = 0 to CanBox = 10, so inserting a member shifts every later
	/// value and changes what stored numbers mean.
	/// </summary>
	public enum ExtendPosDataType
	{
		none			= 0,
		GeoFence,
		RFID,
		BarCode,
		EngineAlert,
		SpeedAlert,
		PowerAlert,
		ImpactDetectedAlert,
		Idle,
		FUEL,
		CanBox
	}
	#endregion
	#region MsgType - Basic
	/// <summary>
	/// Implicit values 0 to 7, ending with A1_Garmin = 7; adding a member in the middle renumbers
	/// the rest.
	/// </summary>
	public enum EMsgType
	{
		none		= 0,
		A1_RequestMsg,
		A1_ResponseMsg,
		A1_PositionMsg,
		A1_Acknowledgement,
		A1_TextMsg,
		A1_ErrorResponse,
		A1_Garmin
	}
	#endregion
	#region EPositionGPSExtendType
	public enum EPositionGPSExtendType
	{
		Normal		= 0,
		J1939		= 1
	}
	#endregion
	#region PositionMsg
	/// <summary>
	/// GPSMsg and HeartBeatMsg share values 1 and 2 with PBreadCrumb and PDeleteMsgBlock, and none
	/// shares 0 with PStandardPosition. Enum.ToString cannot tell the two names of a pair apart,
	/// and a switch cannot list both names of a pair.
	/// </summary>
	public enum EPositionMsg_MsgType
	{
		none				= 0,
		GPSMsg				= 1,
		HeartBeatMsg		= 2,
		CCDMsg				= 3,
		// Report codes that MakePositionMsg sorts by; each is the EMessageID of the same report.
		PStandardPosition				= EMessageID.GetPosition,
		PBreadCrumb						= EMessageID.LogPosition,
		PDeleteMsgBlock					= EMessageID.TrackingPosition,
		PRFIDMsg						= EMessageID.RFID,
		PBarCodeMsg						= EMessageID.BarcodeReport,
		PPowerOn						= EMessageID.PowerUpAlert,
		PEngineStartAlert				= EMessageID.EngineAlert,
		PSpeedSetAlert1					= EMessageID.HighSpeedAlert,
		PSpeedSetAlert2					= EMessageID.HighSpeedReport,
		PInsideGeofenceAlert			= EMessageID.GeoFenceEntryAlert,
		POutGeofenceAlert				= EMessageID.GeoFenceExitAlert,
		PExternalPowerAlert				= EMessageID.MainPowerLowAlert,
		PBackUpBattteryAlert			= EMessageID.BatteryPowerLowAlert,
		PHeartBeatMsg					= EMessageID.HeartBeat,
		PAttenuationGeofenceAlert		= EMessageID.HomeAlert,
		PExternalPowerRestoredAlert		= EMessageID.MainPowerRestoredAlert,
		PBackUpBattteryRestoredAlert	= EMessageID.BatteryPowerRestored,
		PImpactDetectedAlert			= EMessageID.ImpactDetectionAlert,
		PImpactIgnitionAlert			= EMessageID.PreImpactDataAlert,
		PImpactMotionAlert				= EMessageID.PostImpactDataAlert,
		PIdleAlert						= EMessageID.IdleAlert,
		PExitIdleAlert					= EMessageID.IdleAlertReport,
		PFUELMsg						= EMessageID.Fuel,
		PJBusCCD						= EMessageID.CCDCameraData,
		PJBusCANBox						= EMessageID.CanBox
	}
	#endregion
	#region PositionCommand
	/// <summary>
	/// Command code written into an outgoing heartbeat frame; the heartbeat report code.
	/// </summary>
	public enum PositionCommand
	{
		SetHeartBeat		= EMessageID.HeartBeat
	}
	#endregion
	#region Request Type
	public enum ERequestType
	{
		none				= 0,
		Query				= 1,
		Setting				= 2
	}
	#endregion
	#region Msg ReportType
	public enum EMsgReportType
	{
		none				= 0,
		Position			= 1,
		GeoFence			= 2,
		RFID				= 3
	}
	#endregion
}
