/*
 * Pairs a peer socket with its own receive buffer, sized by BufferSize, for one asynchronous read.
 */
using System.Net.Sockets;

namespace Cydatro.AVLS.GHost.CommBase
{
	/// <summary>
	/// 非同步接收時，隨BeginReceive傳給Call Back函式的Socket與接收緩衝區
	/// </summary>
	public class TStateObject
	{
		public Socket workSocket = null;
		public byte[] buffer;
		
		public TStateObject(int bufferSize)
		{
			buffer = new byte[bufferSize];
		}
	}
}
