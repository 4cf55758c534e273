using System;

namespace Cydatro.AVLS.GHost.CommBase
{
	/// <summary>
	/// SMS 模組發生錯誤時引發之例外
	/// </summary>
	public class SMSException : Exception
	{
		/// <summary>
        /// 內部變數定義代碼表格
		/// </summary>
		private int FErrorCode;

		/// <summary>
		/// 建構子
		/// </summary>
		/// <param name="ErrorCode">錯誤代碼</param>
		public SMSException ( Int32 ErrorCode )
		{
			// The code is kept as given and is not validated; the base exception message is left
			// at its default.
			FErrorCode = ErrorCode;
		}

		/// <summary>
		/// 異常的錯誤之調適用代碼
		/// </summary>
		public Int32 ErrorCode
		{
			set
			{
				FErrorCode = value;
			}
			get
			{
				return FErrorCode;
			}
		}
	}
}
