/*
 * Makes a GPS position message into the default position message, optionally followed by a J1939
 * extension chosen through the static DefaultGPSExtendType. The parsing constructor fills the GPS
 * fields first, then creates the extension and lets it parse the bytes beyond the base body. Once
 * present, the extension adds its length to GetBodyLength and its output to DataToString,
 * DataToStruct (as MsgPosExtend) and GetBinary. The abstract TA1_PositionMsg_MsgPos_Extend defines
 * what such an extension must provide.
 */
using System;
using System.IO;
using System.Linq;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// A1 Position內容(GPS消息)
    /// </summary>
    public class TA1_PositionMsg_MsgPos : TA1_PositionMsg_GPS
    {
        /// <summary>
        /// 默認消息包類型
        /// </summary>
        public static EPositionGPSExtendType DefaultGPSExtendType;

        private TA1_PositionMsg_MsgPos_Extend FA1_PositionMsg_MsgPos_Extend;

        public TA1_PositionMsg_MsgPos()
            : base()
        {
        }

        public TA1_PositionMsg_MsgPos(TA1_MsgInfo msginfo, Byte[] bodyData)
        {
            paser(msginfo, ref bodyData);

            // DefaultGPSExtendType is static and read here for each message, so it decides the
            // extension for every message parsed after it is set. Only J1939 creates one; any
            // other value leaves the extension null.
            switch (DefaultGPSExtendType)
            {
                case EPositionGPSExtendType.J1939:
                    FA1_PositionMsg_MsgPos_Extend = new TA1_PositionMsg_MsgPos_Extend_J1939();

                    break;
                default:

                    break;
            }

            if (FA1_PositionMsg_MsgPos_Extend != null)
            {
                // The extension does not exist until after paser, so PositionBodySize is 46 here
                // and the extension gets DataLength minus 46. A declared length of 67 passes 21.
                FA1_PositionMsg_MsgPos_Extend.paser(msginfo, ref bodyData, DataLength - this.PositionBodySize);
            }

        }

        protected override Int32 GetBodyLength() 
        {
            Int32 Total = base.GetBodyLength();

            // After the extension has parsed, its length is counted too, so the 67-byte example
            // gives 46 + 21 = 67.
            if (FA1_PositionMsg_MsgPos_Extend != null)
                Total += FA1_PositionMsg_MsgPos_Extend.PositionBodySize;
            return Total;
        }


        public override string DataToString()
        {
            if (FA1_PositionMsg_MsgPos_Extend != null)
                return base.DataToString() + "," + FA1_PositionMsg_MsgPos_Extend.DataToString();
            else
                return base.DataToString();
        }
                
        /// <summary>
        /// convert data to struct
        /// </summary>
        /// <returns></returns>
        public override SA1_PositionMsg DataToStruct()
        {
            SA1_PositionMsg temp=base.DataToStruct();
            temp.MsgPosExtend = FA1_PositionMsg_MsgPos_Extend;
            return temp;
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
            if (FA1_PositionMsg_MsgPos_Extend != null)
                _BinaryWriter.Write(FA1_PositionMsg_MsgPos_Extend.GetBinary());
            return _MemoryStream.ToArray();
        }

        /// <summary>
        /// Import
        /// </summary>
        /// <param name="PosData"></param>
        /// <returns></returns>
        public override void Import(SA1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Unlike the other position subclasses, this assigns even when MsgPosExtend is null,
            // which clears any extension the instance held.
            FA1_PositionMsg_MsgPos_Extend = PosData.MsgPosExtend;
        }
    }

    public abstract class TA1_PositionMsg_MsgPos_Extend
    {
        protected EPositionGPSExtendType FPositionGPSExtendType;

        public abstract Int32 GetBodyLength();

        public abstract String DataToString();

        public abstract void paser(TA1_MsgInfo msginfo, ref Byte[] bodyData,Int32 DataLength);

        public abstract Byte[] GetBinary();
        
        public EPositionGPSExtendType PositionGPSExtendType
        {
            get
            {
                return FPositionGPSExtendType;
            }
        }

        /// <summary>
        /// get the struct bodyData size
        /// </summary>
        public Int32 PositionBodySize
        {
            get { return GetBodyLength(); }
        }
    }
}
