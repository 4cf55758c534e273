/*
 * Extends the GPS position message with a trailing RFID block whose decoding is chosen by the
 * static RFIDDecorder. paser fills the GPS fields through the base class and passes the leftover
 * declared length and the decoder choice to TA1_ExtendPosData_RFID. DataToString, DataToStruct and
 * GetBinary append the block when it was parsed or imported.
 */
using System;
using System.IO;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// RFID消息包
    /// </summary>
    public class TA1_PositionMsg_RFID : TA1_PositionMsg_GPS
    {
        /// <summary>
        /// Being static, one setting applies to every RFID message parsed after it changes. It
        /// defaults to Original and only paser reads it.
        /// </summary>
        public static ERFIDDecorder RFIDDecorder = ERFIDDecorder.Original;

        /// <summary>
        /// Null until paser finds enough bytes or Import supplies data. GetBinary writes it only when
        /// set.
        /// </summary>
        private TA1_ExtendPosData_RFID BaseData;

        public TA1_PositionMsg_RFID()
            : base()
        {
        }

        public TA1_PositionMsg_RFID(TA1_MsgInfo msginfo, Byte[] bodyData)
        { 
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // With the 46-byte base body, a declared length of 54 leaves ExpendLength 8. If
            // bodyData is shorter than that after base.paser, BaseData stays null.
            Int32 ExpendLength = FDataLength - this.PositionBodySize;
            if (bodyData.Length >= ExpendLength)
            {
                BaseData = new TA1_ExtendPosData_RFID(msginfo, bodyData, ExpendLength, RFIDDecorder);
            }
        }

        public override String DataToString()
        {
            StringBuilder St = new StringBuilder(256);
            St.Append(base.DataToString());
            if (BaseData != null)
            {
                St.Append(",");
                St.Append(BaseData.DataToString());
            }

            return St.ToString();
        }

        /// <summary>
        /// 转换为轨迹消息包结构
        /// </summary>
        /// <returns></returns>
        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg temp = base.DataToStruct();
            // This replaces the null ExtendPosData from the base, so the struct carries the RFID
            // block or null.
            temp.ExtendPosData = BaseData;
            return temp;
        }

        /// <summary>
        /// Import
        /// </summary>
        /// <param name="PosData"></param>
        /// <returns></returns>
        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Throws InvalidCastException when ExtendPosData holds a non-RFID extension. A
                // null one leaves BaseData as it was.
                BaseData = (TA1_ExtendPosData_RFID)PosData.ExtendPosData;
            }
        }

        /// <summary>
        /// bodyData
        /// </summary>
        /// <returns></returns>
        public override Byte[] GetBinary()
        {
            MemoryStream _MemoryStream = new MemoryStream();
            BinaryWriter _BinaryWriter = new BinaryWriter(_MemoryStream);
            _BinaryWriter.Write(base.GetBinary());
            // The RFID part is written only when BaseData was set.
            if (BaseData != null)
            {
                _BinaryWriter.Write(BaseData.GetBinary());
            }
            return _MemoryStream.ToArray();
        }
    }
}
