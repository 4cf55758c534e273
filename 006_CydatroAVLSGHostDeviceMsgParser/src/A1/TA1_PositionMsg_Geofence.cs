/*
 * Extends the GPS position message with a trailing geofence block. paser reads the shared GPS
 * fields through the base class, then builds TA1_ExtendPosData_GeoFence from the bytes beyond the
 * base body. The string, struct and binary forms add that block after the base output when it
 * exists, and Import copies it back from ExtendPosData.
 */
using System;
using System.IO;
using System.Text;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// GeoFence消息包
    /// </summary>
    public class TA1_PositionMsg_Geofence : TA1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until paser finds enough bytes or Import supplies data. GetBinary omits it when
        /// unset.
        /// </summary>
        private TA1_ExtendPosData_GeoFence BaseData;

        public TA1_PositionMsg_Geofence()
            : base()
        {
        }

        /// <summary>
        /// Parses at once. The implicit base() has already set the message type to GPSMsg.
        /// </summary>
        public TA1_PositionMsg_Geofence(TA1_MsgInfo msginfo, Byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TA1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // The base body counts 46 bytes, so a declared FDataLength of 60 gives ExpendLength
            // 14. The block is built only when bodyData holds at least that many bytes after
            // base.paser.
            Int32 ExpendLength = FDataLength - this.PositionBodySize;
            if (bodyData.Length >= ExpendLength)
            {
                BaseData = new TA1_ExtendPosData_GeoFence(msginfo, bodyData, ExpendLength);
            }
        }      

        public override String DataToString()
        {
            // The geofence text follows the base text after one comma; without a block the output
            // equals the base string.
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
            // This overwrites the null ExtendPosData the base sets, so a message without geofence
            // data yields null here too.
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
                // A different extension type in ExtendPosData makes this cast throw
                // InvalidCastException. A null one leaves BaseData unchanged.
                BaseData = (TA1_ExtendPosData_GeoFence)PosData.ExtendPosData;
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
            // The geofence data is written only when BaseData was set.
            if (BaseData != null)
            {
                _BinaryWriter.Write(BaseData.GetBinary());
            }
            return _MemoryStream.ToArray();
        }
    }
}
