namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
	/// <summary>
	/// TA1MsgType类：消息类型转换器.
	/// </summary>
	public class TA1_MsgType : TMsgType
	{
		/// <summary>
		/// Stored at construction and only readable afterwards, so an instance's type never
		/// changes.
		/// </summary>
		private EMsgType FA1MsgType;

		/// <summary>
		/// 构造函数.
		/// </summary>
		/// <param name="type">输入类型EMsgType.</param>
		public TA1_MsgType(EMsgType type)
		{
			this.FA1MsgType = type;
		}

		/// <summary>
		/// A1消息类型:EA1MsgType类型.
		/// </summary>
		public EMsgType A1MsgType
		{
			get { return this.FA1MsgType; }
		}
	}
}
