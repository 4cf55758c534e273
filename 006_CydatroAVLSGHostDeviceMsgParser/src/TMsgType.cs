namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
	/// <summary>
	/// TMsgType类：消息类型转换器
	/// 将不同协议的消息类型，转换为统一的消息类型
	/// </summary>
	public abstract class TMsgType
	{
		/// <summary>
		/// Base for protocol-specific message types that map to the unified message type.
		/// </summary>
		protected TMsgType()
		{
		}

		/// <summary>
		/// Encoding byte of a response frame header (encoding 1, type 1).
		/// </summary>
		public const byte Response = 1;
	}
}
