using System;
using System.Xml.Serialization;
using Cydatro.AVLS.GHost.Utility.ExtreSource;
using Cydatro.AVLS.GHost.Connection;

namespace Cydatro.AVLS.GHost.CommBase
{
    /// <summary>
    /// 表伺服端或用戶端的通訊型態
    /// none    未定義
    /// client  為用戶端
    /// server  為伺服端
    /// </summary>
    public enum EUnitPosition : int
    {
        none = 0,
        Client = 1,
        Server = 2,
    }
    /// <summary>
    /// 通訊埠的狀態
    /// none    未定義
    /// open    通訊埠開啟
    /// close   通訊埠關閉
    /// </summary>
    public enum ECommStatus : int
    {
        /// <summary>
        /// Unlike the other enums here, none is 1 rather than 0, so a default(ECommStatus) of 0
        /// matches no named member.
        /// </summary>
        none = 1,
        Close = 2,
        Open = 3,
    }
    /// <summary>
    /// 線路狀態
    /// OffLine     離線
    /// OnLine      已連線
    /// Connecting  正在連線
    /// 
    /// </summary>
    public enum ELineCondition : int
    {
        OffLine  = 0,
        OnLine = 1,
        Connecting = 2
    }
    public delegate void OnError_SMS ( String Phone, System.Exception ex );
    public delegate void OnError_TCP ( System.Net.Sockets.Socket receivePoint, System.Exception ex );
    public delegate void OnError_UDP ( System.Net.IPEndPoint receivePoint, System.Exception ex );
    public delegate void OnError_Console(Int32 Port, System.Exception ex);

    public delegate void OnReceiveMsg_SMS ( String IncomingMsg, String Phone );
    public delegate void OnReceiveMsg_UDP ( byte[] data, System.Net.IPEndPoint receivePoint );
    public delegate void OnReceiveMsg_TCP ( byte[] data, System.Net.Sockets.Socket receivePoint );
    public delegate void OnReceiveMsg_Console(String IncomingMsg, Int32 Port);

    /// <summary>
    /// X-MODEM 在第二版時傳送的控制字元
    /// </summary>
    internal enum ECtrl
    {
        /// <summary>
        /// Sent as the character value 'C' (0x43) rather than as a control byte.
        /// </summary>
        START = 'C', //應該是類似TCP/IP的Request
        SOH = 0x01,
        STX = 0x02,
        EOT = 0x04,
        ACK = 0x06,
        NAK = 0x15,
        CAN = 0x18,
        CTRLZ = 0x1A,
    }

    /// <summary>
    /// 表X-Modem的狀態
    /// none            未定義
    /// StartSending    開始傳送
    /// PackageReceive  封包接收
    /// StopTransfer    終止傳遞
    /// </summary>
    public enum EXModemStatus
    {
        none = 0,
        StartSending = 1,
        PackageReceive = 2,
        StopTransfer = 3,
    }

    /// <summary>
    /// The data argument is untyped, so the receiver must know which type to cast it to.
    /// </summary>
    public delegate void DCallBack(Object sender, Object data, TConnection Connection);
    
    /// <summary>
    /// 通訊的訊息封包結構
    /// 目前只有兩種：
    /// 原始通訊資料格式S1與XML
    /// 
    /// 表資料封包的結構型態
    /// none    未定義
    /// S1      一般AVL發送與回覆訊息使用之封包
    /// XML     當TAIP無法適用時用來當作封包結構之型態
    /// </summary>
    public enum EDataStructType
    {
        none = 0,
        S1 = 1,
        XML = 2,
    }

    /// <summary>
    /// Serializing this struct works only when the object held in Data is itself serializable.
    /// </summary>
    [Serializable]
    public struct SSerialContainer
    {
        public object Data;
    }

    public enum ECommBaseErrorCode
    {
        /// <summary>
        /// Values start at 1 and are the codes given to SMSException.ErrorCode.
        /// </summary>
        ListenError = 1,
        AcceptCallbackError = 2,
        ReadCallBack1 = 3,
        ReadCallBack2 = 4,
    }
    /// <summary>
    /// 作Modem模式來傳送短訊
    /// synchronous: 將短訊封包通知文字告到Modem後，等回應，若送成功，再傳送簡訊內容
    /// </summary>
    public enum ESMSCommunicationMode
    {
        /// <summary>
        /// PDU = 0 makes PDU the default value of this enum.
        /// </summary>
        PDU = 0,
        TEXT = 1
    }
}
