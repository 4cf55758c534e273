using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    /// <summary>
    /// 延伸的位置訊息基底類別
    /// </summary>
    public abstract class TP1_ExtendPosData
    {
        /// <summary>
        /// Tells consumers of the base type which concrete extension they hold.
        /// </summary>
        public ExtendPosDataType type;

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public abstract string DataToString();

        /// <summary>
        /// 取得二進位的媒體元件狀態
        /// </summary>
        /// <returns>二進位的媒體訊息</returns>
        public abstract Byte[] GetBinary();
        
    }

    /// <summary>
    /// Geo事件訊息
    /// </summary>
    public class TP1_ExtendPosData_GeoFence : TP1_ExtendPosData
    {
        /// <summary>
        /// Geo事件結構點
        /// </summary>
        private SP1_ExtPositionMsg_GeoFence BaseData;

        /// <summary>
        /// 將資料流解析為物件
        /// </summary>
        /// <param name="msginfo">訊息資訊</param>
        /// <param name="bodyData"> 資料流設定</param>
        public TP1_ExtendPosData_GeoFence(TP1_MsgInfo msginfo, Byte[] bodyData, Int32 DataLength)
            : base()
        {
            type = ExtendPosDataType.GeoFence;
                
            // Only the first extension byte is used on binary links. On SMS and console the
            // geofence index is the 16th text field; text with fewer fields leaves the index at 0.
            switch(msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // Only DataLength bytes from the start are taken. With no extension bytes, the
                    // index falls back to 0.
                    Byte[] FReserve = TByteArray.GetBytes(bodyData,0,DataLength);
                    if (FReserve.Length > 0)
                        BaseData.GeoFenceIndex = FReserve[0];
                    else
                        BaseData.GeoFenceIndex = 0;
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string rawData = Encoding.Unicode.GetString(bodyData);
                    List<string> d = TByteArray.divideSring(rawData, ",");

                    if (d.Count >= 16)
                    {
                        BaseData.GeoFenceIndex = Convert.ToByte(d[15]);
                    }
                    break;
            }
        }

        /// <summary>
        /// 起始化物件
        /// </summary>
        public TP1_ExtendPosData_GeoFence(SP1_ExtPositionMsg_GeoFence GeoFenceData)
            : base()
        {
            type = ExtendPosDataType.GeoFence;
            BaseData = GeoFenceData;
        }

        /// <summary>
        /// 將物件解析為字串
        /// </summary>
        /// <returns>字串資訊</returns>
        public override string DataToString()
        {
            // Because BaseData is a struct, an object that was never parsed still prints the
            // default index.
            return BaseData.DataToString();
        }

        /// <summary>
        /// 將P1的Geo資料轉換成結構
        /// </summary>
        /// <returns>結構資料</returns>
        public SP1_ExtPositionMsg_GeoFence DataToStruct()
        {
            return this.BaseData;
        }

        /// <summary>
        /// 取得二進位的媒體元件狀態
        /// </summary>
        /// <returns>二進位的媒體訊息</returns>
        public override Byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            using (BinaryWriter bw = new BinaryWriter(ms))
            {
                // A single byte is written, which is the same size as the binary extension read
                // back by the parser.
                bw.Write(BaseData.GeoFenceIndex);
            }
            return ms.ToArray();
        }
    }
}
