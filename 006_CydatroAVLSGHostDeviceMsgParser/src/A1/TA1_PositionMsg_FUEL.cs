/*
 * Adds a fuel block to the GPS position message. The constructor that takes a message runs paser.
 * paser first fills the shared GPS fields through the base class, then hands the remaining
 * declared length to TA1_ExtendPosData_FUEL. DataToString, DataToStruct and GetBinary each append
 * that block after the base output when it exists, and Import restores it from a struct's
 * ExtendPosData.
 */
using System;
using System.IO;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// Fuel消息包
    /// </summary>
    public class TA1_PositionMsg_FUEL : TA1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until paser finds enough bytes or Import supplies data. GetBinary omits it when
        /// unset.
        /// </summary>
        private TA1_ExtendPosData_FUEL BaseData;

        public TA1_PositionMsg_FUEL()
            : base()
        {
        }

        /// <summary>
        /// Parses straight away. The implicit base() still runs first and tags the message type as
        /// GPSMsg.
        /// </summary>
        public TA1_PositionMsg_FUEL(TA1_MsgInfo msginfo, Byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // PositionBodySize is 46 here, so a declared length of 56 leaves 10 bytes for the fuel
            // block. The check below compares that count with bodyData as base.paser left it.
            Int32 ExpendLength = FDataLength - this.PositionBodySize;
            if (bodyData.Length >= ExpendLength)
            {
                BaseData = new TA1_ExtendPosData_FUEL(msginfo, bodyData, ExpendLength);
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
            // This replaces the null ExtendPosData that the base sets, so the struct carries the
            // fuel block or null.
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
                // The cast throws InvalidCastException if ExtendPosData holds another extension
                // type. A null ExtendPosData keeps whatever BaseData already held.
                BaseData = (TA1_ExtendPosData_FUEL)PosData.ExtendPosData;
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
            // The fuel data is written only when BaseData was set.
            if (BaseData != null)
            {
                _BinaryWriter.Write(BaseData.GetBinary());
            }
            return _MemoryStream.ToArray();
        }
    }
}
