/*
 * Records a communication failure with a device. The constructor marks the error type as
 * Communication and keeps the message info, connection type and exception, which are read back
 * through properties. DataToString returns the exception's message.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
    /// <summary>
    /// класс описывает системные ошибки, связанные с обменом даннымю
    /// с девайсом
    /// </summary>
    /// 
    
    public class TErrorResponse_Communication : TErrorResponse
    {

        private Exception Fex;
        private EMsgConnectionType FConnectionType;

        public TErrorResponse_Communication(TMsgInfo msginfo, EMsgConnectionType ConnectionType, Exception ex)
        {
            FErrorType = EErrorType.Communication;
            MsgInfo = msginfo;
            Fex = ex;
            FConnectionType = ConnectionType;

        }

        public override string DataToString()
        {
            return Fex.Message;
        }

        public EMsgConnectionType ConnectionType
        {
            get { return FConnectionType; }
        }

        public Exception ExceptionInfo
        {
            get { return Fex; }
        }
    }
}
