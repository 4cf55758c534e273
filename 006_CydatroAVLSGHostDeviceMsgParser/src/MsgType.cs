/*
 * Transports a message arrives over, and which device-protocol parser handles it; both number from
 * zero implicitly.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
	#region MsgConnectionType
	public enum EMsgConnectionType
	{
		none,
		tcp,
		udp,
		sms,
		console,
		system
	}
	#endregion
	#region MsgParserType
	public enum EMsgParserType
	{
		MsgParser_A1,
		MsgParser_EV6,
		MsgParser_P1,
		MsgParser_U1,
		MsgParser_Xseries,
		MsgParser_TTIA,
		MsgParser_U1EPA
	}
	#endregion
}
