/*
 * Wraps another exception together with a CommBase error code. Message, Data, Source and
 * GetBaseException all read from the wrapped exception, while CommBaseMessage returns the name of
 * the enum code. Setting Source writes only to this object's own base value, which the getter does
 * not return.
 */
using System;
using System.Collections;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.CommBase
{
	public class TCommBaseException : Exception
	{
		private Exception FException;
		private ECommBaseErrorCode FCommBaseErrorCode;
		
		/// <summary>
		/// The base constructor gets no message or inner exception, so InnerException stays null
		/// and the source is reached only through the Exception property.
		/// </summary>
		public TCommBaseException(Exception SourceException, ECommBaseErrorCode CommBaseErrorCode) : base()
		{	
			FException = SourceException;
			FCommBaseErrorCode = CommBaseErrorCode;
		}		
		
		//
		// 訊息有兩個: 1.CommBaseMessage 2.Exception.Message
		//
		public string CommBaseMessage
		{
			get {
				return FCommBaseErrorCode.ToString();
			}
		}	
		
		public ECommBaseErrorCode CommBaseErrorCode
		{
			get {
				return FCommBaseErrorCode;
			}
		}		

		public Exception Exception
		{
			get {
				return FException;
			}
		}		
		
		public override Exception GetBaseException()
		{
			return FException.GetBaseException();
		}

		public override IDictionary Data
		{
			get {
				return FException.Data;
			}
		}

		public override String Message
		{
			get {
				return FException.Message;
			}
		}

		public override String Source
		{
			get {
				return FException.Source;
			} 
			set {
				base.Source = value;
			}
		}
	}
}
