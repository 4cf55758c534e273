/*
 * Error categories for error responses; none, the first value, is the default.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
	#region ErrorResponse
	public enum EErrorType
	{
		none,
		Connection,
		Communication,
		Message,
		Package
	}
	#endregion
}
