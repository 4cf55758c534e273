/*
 * Enumerations for a simulated device's work status and work type, each with none as 0.
 */
namespace Cydatro.AVLS.GHost.DeviceSimulate
{   
    public enum EWorkStatus
    { 
        none = 0,   //無狀態
        waiting,    //任務等待
        delete  //任務結束等待刪除
    }

    public enum EWorktype : int
    {       
        none = 0,       //無工作
        send = 1,          //傳送模式
    }
}
