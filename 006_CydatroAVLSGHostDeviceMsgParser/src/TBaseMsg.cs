/*
 * Abstract root of parsed device messages: carries the header information in MsgInfo and requires
 * a DataToString text form.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
	public abstract class TBaseMsg
	{
		protected TMsgInfo FMsgInfo;

		public TMsgInfo MsgInfo
		{
			get { return FMsgInfo; }
            set { FMsgInfo = value; }
		}

        /// <summary>
        /// 将消息转换为字符串.
        /// </summary>
        /// <returns>消息包含</returns>
        public abstract string DataToString();
	}
}
