namespace Cydatro.AVLS.GHost.DeviceMsgParser
{
    /// <summary>
    /// класс описывает системные ошибки, связанные с подкл-ем девайсов
    /// </summary>
    /// 
    
    public class TErrorResponse_Connection: TErrorResponse
    {

        /// <summary>
        /// Marks the error as a connection error. DataToString returns a fixed text whatever the
        /// message holds.
        /// </summary>
        public TErrorResponse_Connection(TMsgInfo msginfo)
        {
            FErrorType = EErrorType.Connection;
            MsgInfo = msginfo;
        }

        public override string DataToString()
        {
            return "Connection Error Occurred";
        }

    }
}
