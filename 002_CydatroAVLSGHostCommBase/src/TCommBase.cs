/*
 * Holds the state shared by every communication component: the port status, the receive buffer
 * size (8192 bytes by default) and a connection type that only subclasses set.
 */
using Cydatro.AVLS.GHost.Connection;

namespace Cydatro.AVLS.GHost.CommBase
{
	/// <summary>
	/// 所有通訊元件(Client與Server)的共同基底：通訊埠狀態、緩衝區大小與連線型態
	/// </summary>
	public abstract class TCommBase
	{
		protected ECommStatus FCommStatus = ECommStatus.none;
		protected int FBufferSize = 8192;
		protected EConnectionType FConnectionType = EConnectionType.none;
		
		public int BufferSize
		{
			get {
				return FBufferSize;
			}
			set {
				FBufferSize = value;
			}
		}
		
		public EConnectionType ConnectionType
		{
			get {
				return FConnectionType;
			}
		}
	}
}
