/*
 * Holds the J1939 extension of a position message. paser reads a fixed run of vehicle values from
 * tcp or udp bodies into BaseData and records the declared extension length. GetBodyLength reports
 * that length, and GetBinary uses it to size its output. The second constructor wraps ready-made
 * data instead and leaves the recorded length at 0. DataToString and GetBinary read BaseData, so
 * they need it set by one of these two paths.
 */
using System;
using System.IO;
using System.Linq;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// J1939消息包
    /// </summary>
    public class TA1_PositionMsg_MsgPos_Extend_J1939 : TA1_PositionMsg_MsgPos_Extend
    {
        private SA1_positionMsg_MsgPos_Extend_J1939 BaseData;
        /// <summary>
        /// Stays 0 until paser runs. The owning message adds this value to its 46-byte body length.
        /// </summary>
        private Int32 FDataLength = 0;

        public TA1_PositionMsg_MsgPos_Extend_J1939()
        {
            FPositionGPSExtendType = EPositionGPSExtendType.J1939;
        }

        public TA1_PositionMsg_MsgPos_Extend_J1939(SA1_positionMsg_MsgPos_Extend_J1939 Data)
        {
            FPositionGPSExtendType = EPositionGPSExtendType.J1939;
            BaseData = Data;
        }

        public override void paser(TA1_MsgInfo msginfo, ref Byte[] bodyData,Int32 DataLength)
        {
            FDataLength = DataLength;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    BaseData = new SA1_positionMsg_MsgPos_Extend_J1939();
                    BaseData.FVSS = TByteArray.ByteConvert(ref bodyData);
                    BaseData.FRPM = TByteArray.UInt16ConvertSequela(ref bodyData);
                    BaseData.FECT = TByteArray.Int16ConvertSequela(ref bodyData);
                    BaseData.FFLL = TByteArray.ByteConvert(ref bodyData);
                    BaseData.FFLC = TByteArray.UInt16ConvertSequela(ref bodyData);
                    BaseData.FEOT = TByteArray.Int16ConvertSequela(ref bodyData);
                    BaseData.FTBC = TByteArray.UInt16ConvertSequela(ref bodyData);
                    BaseData.FTPL = TByteArray.ByteConvert(ref bodyData);
                    BaseData.FAxleWeight = TByteArray.UInt16ConvertSequela(ref bodyData);
                    BaseData.FTotalDistance = TByteArray.UInt32ConvertSequela(ref bodyData);
                    // The fields above take 19 bytes by their reader types, and FBreakPriPress
                    // adds 2 more. It is read only when the declared length exceeds 19; at exactly
                    // 19 it is not assigned.
                    if (FDataLength > 19)
                    {
                        BaseData.FBreakPriPress = TByteArray.UInt16ConvertSequela(ref bodyData);
                    }
                    break;
                // sms bodies are not parsed, and BaseData is not assigned on this path.
                case EMsgConnectionType.sms:

                    break;
            }
        }

        public override int GetBodyLength() 
        {
            return FDataLength;
        }

        public override String DataToString()
        {
            // Values are joined in wire order with commas and no trailing comma. FBreakPriPress is
            // always printed, even when paser skipped it.
            String DataMessage = "";
            DataMessage = DataMessage + BaseData.FVSS.ToString() + ",";
            DataMessage = DataMessage + BaseData.FRPM.ToString() + ",";
            DataMessage = DataMessage + BaseData.FECT.ToString() + ",";
            DataMessage = DataMessage + BaseData.FFLL.ToString() + ",";
            DataMessage = DataMessage + BaseData.FFLC.ToString() + ",";
            DataMessage = DataMessage + BaseData.FEOT.ToString() + ",";
            DataMessage = DataMessage + BaseData.FTBC.ToString() + ",";
            DataMessage = DataMessage + BaseData.FTPL.ToString() + ",";
            DataMessage = DataMessage + BaseData.FAxleWeight.ToString() + ",";
            DataMessage = DataMessage + BaseData.FTotalDistance.ToString() + ",";
            DataMessage = DataMessage + BaseData.FBreakPriPress.ToString();
  
            return DataMessage;
        }

        /// <summary>
        /// Returns the held BaseData directly. The abstract base does not declare this method, so
        /// callers need the concrete type.
        /// </summary>
        public SA1_positionMsg_MsgPos_Extend_J1939 DataToStruct()
        {
            return BaseData;
        }

        /// <summary>
        /// bodyData
        /// </summary>
        /// <returns></returns>
        public override Byte[] GetBinary()
        {
            MemoryStream _MemoryStream = new MemoryStream();
            BinaryWriter _BinaryWriter = new BinaryWriter(_MemoryStream);
            _BinaryWriter.Write(BaseData.FVSS);
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FRPM));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FECT));
            _BinaryWriter.Write(BaseData.FFLL);
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FFLC));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FEOT));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FTBC));
            _BinaryWriter.Write(BaseData.FTPL);
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FAxleWeight));
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FTotalDistance));
            // FBreakPriPress is written here; the output is then fitted to the parsed body length.
            _BinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.FBreakPriPress));
            Byte[] _Result = _MemoryStream.ToArray();
            // If each value takes its type width, the writes above give 21 bytes; Array.Resize
            // then cuts or zero-pads them to FDataLength. A declared length of 19 drops
            // FBreakPriPress, 21 keeps everything, and 0 (the data constructor) returns the 21
            // bytes as written.
            if (FDataLength > 0 && _Result.Length != FDataLength)
            {
                Array.Resize(ref _Result, FDataLength);
            }
            return _Result;
        }
               
    }
}
