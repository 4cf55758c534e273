/*
 * Turns the extended block that follows a position report into typed values and back into bytes,
 * with one subclass each for a geofence index, an RFID card number, fuel sensor readings, a
 * barcode and an external voltage. Each parsing constructor chooses by connection type. For tcp
 * and udp it reads the slice that TByteArray.GetBytes returns for DataLength. For sms and console
 * it decodes the whole body as UTF-16 text, splits it on commas and reads from index 15 on. A
 * second constructor wraps an existing record, DataToStruct hands that record back, and GetBinary
 * writes the held values with no length prefix.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.IO;
using System.Net.Sockets;
using Cydatro.AVLS.GHost.Utility;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// Common base for the extended blocks, so a position message can hold any of them through one
    /// reference; every subclass constructor sets type to its own kind, so the kind is known
    /// without a type test.
    /// </summary>
    public abstract class TA1_ExtendPosData
    {
        public ExtendPosDataType type;
        public abstract string DataToString();
        public abstract byte[] GetBinary();
    }

    public class TA1_ExtendPosData_GeoFence : TA1_ExtendPosData
    {
        /// <summary>
        /// Record behind the block: the parsing constructor fills it field by field, or the
        /// wrapping constructor takes it whole. DataToStruct returns it and GetBinary writes it,
        /// and each BaseData in this file follows the same pattern.
        /// </summary>
        SA1_ExtPositionMsg_GeoFence BaseData;

        public TA1_ExtendPosData_GeoFence(TA1_MsgInfo msginfo, byte[] bodyData,int DataLength)
        {
            type = ExtendPosDataType.GeoFence;

            // ConnectionType picks binary or text decoding; a value not listed here leaves
            // GeoFenceIndex unset.
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // Only the first byte is used, so extra bytes are ignored; an empty slice sets
                    // the index to 0.
                    byte[] rvData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    if (rvData.Length > 0)
                        BaseData.GeoFenceIndex = rvData[0];
                    else BaseData.GeoFenceIndex = 0;
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    // The whole of bodyData is decoded and DataLength is not used. The list must
                    // have more than 15 entries, else the index stays unset, and byte.Parse throws
                    // for text such as "abc" or "300".
                    string smsString = System.Text.Encoding.Unicode.GetString(bodyData);

                    List<string> smsBodys = TByteArray.divideSring(smsString, ",");

                    if (smsBodys.Count > 15)
                    {
                        BaseData.GeoFenceIndex = byte.Parse(smsBodys[15]);
                    }

                    break;

            }
        }

        public TA1_ExtendPosData_GeoFence(SA1_ExtPositionMsg_GeoFence GeoFenceData)
        {
            type = ExtendPosDataType.GeoFence;
            BaseData = GeoFenceData;
        }

        public override string DataToString()
        {
            return (BaseData.DataToString());
        }

        public SA1_ExtPositionMsg_GeoFence DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            // BinaryWriter.Write(byte) emits one byte, so the result is always one byte long,
            // matching the first byte the binary parser reads.
            BufWriter.Write(BaseData.GeoFenceIndex);

            return Packet.ToArray();
        }
    }

    public class TA1_ExtendPosData_RFID : TA1_ExtendPosData
    {
        SA1_ExtPositionMsg_RFID BaseData;

        /// <summary>
        /// Decoder choice used by both transports; a value other than Original or Standard leaves
        /// RFID unset.
        /// </summary>
        ERFIDDecorder FRFIDDecorder;

        public TA1_ExtendPosData_RFID(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength,ERFIDDecorder RFIDDecorder)
        {
            type = ExtendPosDataType.RFID;

            FRFIDDecorder = RFIDDecorder;

            string st;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    switch (FRFIDDecorder)
                    {
                        case ERFIDDecorder.Original:
                            byte[] rvData = TByteArray.GetBytes(bodyData, 0, DataLength);
                            st = System.Text.Encoding.ASCII.GetString(rvData);
                            // Original: the body is read as ASCII text that may end with a line
                            // break; splitting on CR and LF keeps what comes before the first one,
                            // e.g. "3132\r\n" gives "3132".
                            string[] subs = st.Split(new char[] { '\r', '\n' });
                            if (subs.Length >= 1)
                                st = subs[0];
                            // The hex-to-bytes helper turns that text into bytes that are read
                            // back as ASCII, and the result is then trimmed and filtered with
                            // OnlyNumberAndLetter mode.
                            BaseData.RFID = System.Text.Encoding.ASCII.GetString(TByteArray.ConverHexToBytes(st));
                            BaseData.RFID = TByteArray.ASCIIFilter(BaseData.RFID.Trim(),TByteArray.EFilterMode.OnlyNumberAndLetter);
                            break;

                        case ERFIDDecorder.Standard:
                            rvData = TByteArray.GetBytes(bodyData, 0, DataLength);
                            // Standard: the received bytes are taken as the card text itself, with
                            // the same trim and filter.
                            string cardNo = System.Text.Encoding.ASCII.GetString(rvData);
                            BaseData.RFID = TByteArray.ASCIIFilter(cardNo.Trim(), TByteArray.EFilterMode.OnlyNumberAndLetter);
                            break;
                    }
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string smsString = System.Text.Encoding.Unicode.GetString(bodyData);

                    List<string> smsBodys = TByteArray.divideSring(smsString, ",");

                    if (smsBodys.Count > 15)
                    {
                        // The text path applies the same decoder choice to index 15, which needs
                        // more than 15 fields, but does no trim or filter.
                        st =smsBodys[15];
                        switch (FRFIDDecorder)
                        {
                            case ERFIDDecorder.Original:
                                BaseData.RFID = System.Text.Encoding.ASCII.GetString(TByteArray.ConverHexToBytes(st));
                                break;
                            case ERFIDDecorder.Standard:
                                BaseData.RFID = st;
                                break;
                        }
                    }

                    break;

            }
        }

        public TA1_ExtendPosData_RFID(SA1_ExtPositionMsg_RFID RFIDData)
        {
            type = ExtendPosDataType.RFID;
            BaseData = RFIDData;
        }

        public override string DataToString()
        {
            return (BaseData.DataToString());
        }

        public SA1_ExtPositionMsg_RFID DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            // Writes the stored text, so for Original this is the decoded card text and not the
            // hex text received; characters outside ASCII become '?'.
            byte[] rfidbyte= System.Text.Encoding.ASCII.GetBytes(BaseData.RFID);

            BufWriter.Write(rfidbyte);

            return Packet.ToArray();
        }
    }

    public class TA1_ExtendPosData_FUEL : TA1_ExtendPosData
    {
        SA1_ExtPositionMsg_FUEL BaseData;

        public TA1_ExtendPosData_FUEL(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.FUEL;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] fuelData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    // The three values are read in the order Frequency, Temperature, TankLevel
                    // from the same array passed by ref, and GetBinary writes them in that order.
                    BaseData.Frequency = TByteArray.UInt16ConvertSequela(ref fuelData);
                    BaseData.Temperature = TByteArray.UInt16ConvertSequela(ref fuelData);
                    BaseData.TankLevel = TByteArray.UInt16ConvertSequela(ref fuelData);
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string smsString = System.Text.Encoding.Unicode.GetString(bodyData);

                    List<string> smsBodys = TByteArray.divideSring(smsString, ",");

                    // Needs at least 18 fields because indexes 15 to 17 are read; UInt16.Parse
                    // throws for text that is not a whole number from 0 to 65535, such as "-1".
                    if (smsBodys.Count > 17)
                    {
                        BaseData.Frequency = UInt16.Parse(smsBodys[15]);
                        BaseData.Temperature = UInt16.Parse(smsBodys[16]);
                        BaseData.TankLevel = UInt16.Parse(smsBodys[17]);
                    }

                    break;
            }
        }

        public TA1_ExtendPosData_FUEL(SA1_ExtPositionMsg_FUEL Data)
        {
            type = ExtendPosDataType.FUEL;
            BaseData = Data;
        }

        public override string DataToString()
        {
            return (BaseData.DataToString());
        }

        public SA1_ExtPositionMsg_FUEL DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            BufWriter.Write(TByteArray.GetBytesSequela(BaseData.Frequency));
            BufWriter.Write(TByteArray.GetBytesSequela(BaseData.Temperature));
            BufWriter.Write(TByteArray.GetBytesSequela(BaseData.TankLevel));

            return Packet.ToArray();
        }
    }

    public class TA1_ExtendPosData_BarCode : TA1_ExtendPosData
    {
        SA1_ExtPositionMsg_BarCode BaseData;

        public TA1_ExtendPosData_BarCode(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.BarCode;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] barcodeData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    // The whole slice becomes the barcode with no trim or filter; bytes above 127
                    // decode as '?'.
                    BaseData.BarCode = System.Text.Encoding.ASCII.GetString(barcodeData);
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string smsString = System.Text.Encoding.Unicode.GetString(bodyData);

                    List<string> smsBodys = TByteArray.divideSring(smsString, ",");

                    if (smsBodys.Count > 15)
                    {
                        // Index 15 is taken as is; with 15 fields or fewer BarCode stays unset.
                        BaseData.BarCode=smsBodys[15];
                    }

                    break;
            }
        }

        public TA1_ExtendPosData_BarCode(SA1_ExtPositionMsg_BarCode BarCode)
        {
            type = ExtendPosDataType.BarCode;
            BaseData = BarCode;
        }

        public override string DataToString()
        {
            return (BaseData.DataToString());
        }

        public SA1_ExtPositionMsg_BarCode DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            // Written with no length or terminator; when parsing, the length comes from the
            // DataLength passed in.
            byte[] barcodebyte = System.Text.Encoding.ASCII.GetBytes(BaseData.BarCode);

            BufWriter.Write(barcodebyte);

            return Packet.ToArray();
        }
    }

    public class TA1_ExtendPosData_EngineAlert : TA1_ExtendPosData
    {
        SA1_ExtPositionMsg_EngineAlert BaseData;

        public TA1_ExtendPosData_EngineAlert(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.EngineAlert;

            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] pwData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    // Only the first value of the slice is read, into ExtVoltage; any later bytes
                    // are ignored.
                    BaseData.ExtVoltage = TByteArray.UInt16ConvertSequela(ref pwData);
                    break;

                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string smsString = System.Text.Encoding.Unicode.GetString(bodyData);

                    List<string> smsBodys = TByteArray.divideSring(smsString, ",");

                    if (smsBodys.Count > 15)
                    {
                        // Index 15 must hold a whole number from 0 to 65535, else UInt16.Parse
                        // throws.
                        BaseData.ExtVoltage = UInt16.Parse(smsBodys[15]);
                    }

                    break;

            }
        }

        public TA1_ExtendPosData_EngineAlert(SA1_ExtPositionMsg_EngineAlert EngineAlert)
        {
            type = ExtendPosDataType.EngineAlert;
            BaseData = EngineAlert;
        }

        public override string DataToString()
        {
            return (BaseData.DataToString());
        }

        public SA1_ExtPositionMsg_EngineAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream Packet = new MemoryStream();
            BinaryWriter BufWriter = new BinaryWriter(Packet);

            // Written through the same TByteArray helper family as the fuel values, mirroring the
            // single read in the binary constructor.
            BufWriter.Write(TByteArray.GetBytesSequela(BaseData.ExtVoltage));

            return Packet.ToArray();

        }
    }
}
