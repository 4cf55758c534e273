/*
 * Two RFID decoding choices: Original is 0 and Standard is 1.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
	public enum ERFIDDecorder
	{
		Original		= 0,
		Standard		= 1
	}
}
