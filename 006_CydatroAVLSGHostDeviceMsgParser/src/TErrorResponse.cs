/*
 * Base for error responses that exposes, read-only, the error kind a derived class stores in
 * FErrorType.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
    public abstract class TErrorResponse : TBaseMsg
    {
        /// <summary>
        /// Parsed error Response Type.
        /// </summary>
        protected EErrorType FErrorType;
        public EErrorType ErrorType
        {
            get { return FErrorType; }
        }
    }
}
