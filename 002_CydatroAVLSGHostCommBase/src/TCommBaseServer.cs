/*
 * Defines the server contract: HostSet copies settings, OpenPort binds and starts listening,
 * ClosePort releases the port, and CommandSend replies to the peer named by its argument.
 */
namespace Cydatro.AVLS.GHost.CommBase
{
	/// <summary>
	/// 伺服端通訊元件：依HostSet的設定開啟通訊埠並監聽，CommandSend的Arg指出回送的對象
	/// (TCP為Socket，UDP為IPEndPoint，SMS為電話號碼，Console為埠號)
	/// </summary>
	public abstract class TCommBaseServer : TCommBase
	{
		public abstract bool Listen();
		public abstract bool OpenPort();
		public abstract void ClosePort();
		public abstract bool CommandSend(byte[] data, object Arg);
		public abstract void HostSet(THostSetting HostSetting);
	}
}
