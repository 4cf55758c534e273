using System;
using System.IO;
using System.Xml.Serialization;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.Utility.ExtreSource;

namespace Cydatro.AVLS.GHost.CommBase.AVL
{
    /// <summary>
    /// 處理所有Avl型態相關的CommBase(Line)
    /// 具有下列兩個功能：
    /// 1. 收取訊息後呼叫DataReceive，將訊息交給RawDataProcessor處理
    /// 2. 當實作此介面的實作類別發生錯誤時呼叫OnErrorException，將此異常訊息送給TraceLogger記錄
    /// 
    /// 定義回收資料與例外訊息時所發生需要處理的事件，例如Data接收與Exception發生需要送給RawDataProcessor或TraceLogger物件
    /// </summary>
    public delegate void DataEventHandler(Byte[] msg, TConnection Connection);
    /// <summary>
    /// 發生錯誤時的外掛處理程式
    /// </summary>
    public delegate void ErrorEventHandler(Exception ex, TConnection Connection);
    /// <summary>
    /// 在HOST裡，主要的COMMBASE物件功能在於：
    /// 1. 收取訊息後呼叫DataReceive，將訊息交給RawDataProcessor處理，當實作此介面的類別發生錯誤時呼叫OnErrorException，將此異常訊息送給TraceLogger記錄
    /// 2. 定義會呼叫的事件處理程式，例如Data收到或Exception或狀態變化時需要將訊息送達外界使用的函式，函式定義為DataReceive、OnException、LineStatusChange*等。
    /// </summary>
    public interface ICommBase_AVL
    {
       /// <summary>
        /// 資料訊息傳送事件
        /// DataProcess - Rawdtaproccessor
        /// </summary>
        DataEventHandler DataReceiveHandler
            {  
            // A consumer assigns this handler, and DataReceive is expected to forward raw bytes to
            // it together with the source connection.
            get;
            set; 
            }

       /// <summary>
       /// 例外訊息事件
       /// OnError - TraceSysLog
       /// </summary>
       ErrorEventHandler DataErrorHandler
            {
                 // Both the exception and the connection where it occurred reach this handler so
                 // the fault can be logged against that link.
                 get;
                 set; 
            }

       /// <summary>
       /// 傳輸資料
       /// </summary>
       /// <param name="msg">訊息內文</param>
       /// <param name="Connection">連線物件</param>
       void DataReceive(Byte[] msg, TConnection Connection);

        /// <summary>
        /// Error Message
        /// </summary>
        /// <param name="ex">發生之錯誤異常</param>
        void OnErrorException(Exception ex, TConnection Connection);



    }
}
