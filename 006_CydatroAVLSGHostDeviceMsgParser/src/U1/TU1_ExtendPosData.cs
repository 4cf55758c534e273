/*
 * Base for extension blocks that render themselves as text and as bytes.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
	public abstract class TU1_ExtendPosData
	{
		public ExtendPosDataType type;
		public abstract string DataToString();
		public abstract byte[] GetBinary();
	}
}
