/*
 * Reads and writes the extra data blocks attached to A1 position messages: speed, power, impact,
 * idle and CAN box readings. Each class can be built either from a received message or from a
 * struct the caller supplies. For tcp/udp it copies the first DataLength bytes and reads
 * fixed-width fields in order. Each TByteArray conversion is passed the buffer by ref, and each
 * call is relied on to take its bytes off the front, so the read order is the field order. For
 * sms/console the body is decoded as UTF-16 text and split on commas, and the extension values
 * start at field index 15. GetBinary writes the fields back in the same order and width, so its
 * output matches the tcp/udp layout.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using Cydatro.AVLS.GHost.Utility.ByteStr;


namespace Cydatro.AVLS.GHost.DeviceMsgParser.A1
{
    /// <summary>
    /// 122/125 Speed Alert
    /// </summary>
    public class TA1_ExtendPosData_SpeedAlert:TA1_ExtendPosData
    {
        /// <summary>
        /// Filled either by parsing or from the struct given to the second constructor. Any field
        /// that parsing does not reach keeps its default value.
        /// </summary>
        private SA1_ExtPositionMsg_SpeedAlert BaseData;

        public TA1_ExtendPosData_SpeedAlert(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.SpeedAlert;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // The three 16-bit values take 6 bytes and are read as maximum speed, average
                    // speed and duration.
                    byte[] FTempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    BaseData.MaxSpeed = TByteArray.UInt16ConvertSequela(ref FTempData);
                    BaseData.AvgSpeed = TByteArray.UInt16ConvertSequela(ref FTempData);
                    BaseData.Duration = TByteArray.UInt16ConvertSequela(ref FTempData);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string Temp = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(Temp, ",");
                    // The text form needs at least 18 comma fields so that indexes 15 to 17 exist.
                    // With fewer fields all three values stay zero.
                    if (list.Count > 17)
                    {
                        BaseData.MaxSpeed = UInt16.Parse(list[15]);
                        BaseData.AvgSpeed = UInt16.Parse(list[16]);
                        BaseData.Duration = UInt16.Parse(list[17]);
                    }
                    break;
            }
        }
        public TA1_ExtendPosData_SpeedAlert(SA1_ExtPositionMsg_SpeedAlert SpeedAlert)
        {
            type = ExtendPosDataType.SpeedAlert;
            BaseData = SpeedAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }
        
        public SA1_ExtPositionMsg_SpeedAlert DataToStruct()
        {
            return BaseData;
        }
        
        public override byte[] GetBinary()
        {
            MemoryStream FStream = new MemoryStream();
            BinaryWriter FBinaryWriter = new BinaryWriter(FStream);
            // Writes the fields in the same order the tcp/udp branch reads them, giving the same
            // 6-byte block.
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.MaxSpeed));//Max Speed
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.AvgSpeed));//Avg Speed
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.Duration));//Speeding Duration
            return FStream.ToArray();
        }
    }

    /// <summary>
    /// 122/127 Power Alert
    /// </summary>
    public class TA1_ExtendPosData_PowerAlert:TA1_ExtendPosData
    {
        private SA1_ExtPositionMsg_PowerAlert BaseData;

        public TA1_ExtendPosData_PowerAlert(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.PowerAlert;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] FTempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    // Two 16-bit values, 4 bytes in all: main voltage first, then battery voltage.
                    BaseData.MainVoltage = TByteArray.UInt16ConvertSequela(ref FTempData);
                    BaseData.BatteryVoltage = TByteArray.UInt16ConvertSequela(ref FTempData);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string Temp = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(Temp, ",");
                    // At least 17 fields are needed, so that indexes 15 and 16 exist.
                    if (list.Count > 16)
                    {
                        BaseData.MainVoltage = UInt16.Parse(list[15]);
                        BaseData.BatteryVoltage = UInt16.Parse(list[16]);
                    }
                    break;
            }
        }
        public TA1_ExtendPosData_PowerAlert(SA1_ExtPositionMsg_PowerAlert PowerAlert)
        {
            type = ExtendPosDataType.PowerAlert;
            BaseData = PowerAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SA1_ExtPositionMsg_PowerAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream FStream = new MemoryStream();
            BinaryWriter FBinaryWriter = new BinaryWriter(FStream);
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.MainVoltage));
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.BatteryVoltage));
            return FStream.ToArray();
        }
    }

    /// <summary>
    /// 122/143 Impact Detected Alert
    /// </summary>
    public class TA1_ExtendPosData_ImpactDetectedAlert:TA1_ExtendPosData
    {
        private SA1_ExtPositionMsg_ImpactDetectedAlert BaseData;

        public TA1_ExtendPosData_ImpactDetectedAlert(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.ImpactDetectedAlert;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] FTempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    // Each axis is one signed byte, so the block must have at least three bytes. A
                    // shorter block leaves all three axes at zero.
                    if (FTempData.Length >= 3)
                    {
                        BaseData.XAsis = TByteArray.SbyteConvert(ref FTempData);
                        BaseData.YAsis = TByteArray.SbyteConvert(ref FTempData);
                        BaseData.ZAsis = TByteArray.SbyteConvert(ref FTempData);
                    }
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                     string Temp = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(Temp, ",");
                    if (list.Count > 17)
                    {
                        // SByte.Parse accepts values from -128 to 127 and throws outside that
                        // range.
                        BaseData.XAsis = SByte.Parse(list[15]);
                        BaseData.YAsis = SByte.Parse(list[16]);
                        BaseData.ZAsis = SByte.Parse(list[17]);
                    }
                    break;
            }
        }
        public TA1_ExtendPosData_ImpactDetectedAlert(SA1_ExtPositionMsg_ImpactDetectedAlert ImpactDetectedAlert)
        {
            type = ExtendPosDataType.ImpactDetectedAlert;
            BaseData = ImpactDetectedAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SA1_ExtPositionMsg_ImpactDetectedAlert DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream FStream = new MemoryStream();
            BinaryWriter FBinaryWriter = new BinaryWriter(FStream);
            // The unchecked cast keeps the signed byte's bit pattern, so -2 is written as 0xFE.
            // This gives a 3-byte block in X, Y, Z order.
            FBinaryWriter.Write(unchecked((byte)BaseData.XAsis));
            FBinaryWriter.Write(unchecked((byte)BaseData.YAsis));
            FBinaryWriter.Write(unchecked((byte)BaseData.ZAsis));
            return FStream.ToArray();
        }
    }

    /// <summary>
    /// 122/164 Idle
    /// </summary>
    public class TA1_ExtendPosData_Idle:TA1_ExtendPosData
    {
        private SA1_ExtPositionMsg_Idle BaseData;

        public TA1_ExtendPosData_Idle(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.Idle;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    byte[] FTempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    BaseData.IdleDuration = TByteArray.UInt16ConvertSequela(ref FTempData);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string Temp = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(Temp, ",");
                    // At least 16 fields are needed, so that index 15 exists.
                    if (list.Count > 15)
                    {
                        BaseData.IdleDuration = UInt16.Parse(list[15]);
                    }
                    break;
            }
        }
        public TA1_ExtendPosData_Idle(SA1_ExtPositionMsg_Idle PowerAlert)
        {
            type = ExtendPosDataType.Idle;
            BaseData = PowerAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SA1_ExtPositionMsg_Idle DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream FStream = new MemoryStream();
            BinaryWriter FBinaryWriter = new BinaryWriter(FStream);
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.IdleDuration));
            return FStream.ToArray();
        }
    }

    /// <summary>
    /// 122/191 CAN_BOX
    /// </summary>
    public class TA1_ExtendPosData_CanBox:TA1_ExtendPosData
    {
        private SA1_ExtPositionMsg_CanBox BaseData;

        public TA1_ExtendPosData_CanBox(TA1_MsgInfo msginfo, byte[] bodyData, int DataLength)
        {
            type = ExtendPosDataType.CanBox;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // The block has 12 bytes of readings: speed, RPM, coolant temperature (read as
                    // signed) and voltage as 16-bit values, then a 32-bit mileage. After them come
                    // 20 bytes of MIL codes, 32 bytes in all.
                    byte[] FTempData = TByteArray.GetBytes(bodyData, 0, DataLength);
                    BaseData.VehicleSpeedSensor = TByteArray.UInt16ConvertSequela(ref FTempData);
                    BaseData.EngineRPM = TByteArray.UInt16ConvertSequela(ref FTempData);
                    BaseData.EngineCoolantTemperature = TByteArray.Int16ConvertSequela(ref FTempData);
                    BaseData.VehicleVoltage = TByteArray.UInt16ConvertSequela(ref FTempData);
                    BaseData.TotalMileage = TByteArray.UInt32ConvertSequela(ref FTempData);
                    BaseData.MILCode = GetMILCode(ref FTempData);
                    break;
                case EMsgConnectionType.sms:
                case EMsgConnectionType.console:
                    string Temp = Encoding.Unicode.GetString(bodyData);
                    List<string> list = TByteArray.divideSring(Temp, ",");
                    // At least 21 fields are needed. Field 20 holds the MIL codes as text, which
                    // is turned into ASCII bytes so the same 20-byte slot parser can read it.
                    if (list.Count > 20)
                    {
                        BaseData.VehicleSpeedSensor = UInt16.Parse(list[15]);
                        BaseData.EngineRPM = UInt16.Parse(list[16]);
                        BaseData.EngineCoolantTemperature = Int16.Parse(list[17]);
                        BaseData.VehicleVoltage = UInt16.Parse(list[18]);
                        BaseData.TotalMileage = UInt32.Parse(list[19]);
                        byte[] FMILData = System.Text.Encoding.ASCII.GetBytes(list[20]);
                        BaseData.MILCode = GetMILCode(ref FMILData);
                    }
                    break;
            }
        }

        /// <summary>
        /// Splits 20 bytes into four 5-character codes. With fewer than 20 bytes it returns an
        /// array of four null entries.
        /// </summary>
        private string[] GetMILCode(ref byte[] Data)
        {
            string[] Values = new string[4];
            if(Data.Length>=20)
            {
                for (int i = 0; i < 4; i++)
                {
                    // Each call cuts the next 5 bytes from the front of Data, so the four slots
                    // are read in order.
                    byte[] aMIL = TByteArray.CutBytes(ref Data, 0, 5);
                    //字串結尾補空格
                    for (int j = 0; j < 5; j++)
                    {
                        // Zero bytes become spaces so that Trim removes the padding. For example,
                        // the bytes 'P','0','3','0',0x00 give "P030".
                        if (aMIL[j] == 0x00)
                            aMIL[j] = 0x20;
                    }
                    Values[i] = Encoding.ASCII.GetString(aMIL).Trim();
                }
            }
            return Values;
        }

        public TA1_ExtendPosData_CanBox(SA1_ExtPositionMsg_CanBox PowerAlert)
        {
            type = ExtendPosDataType.CanBox;
            BaseData = PowerAlert;
        }

        public override string DataToString()
        {
            return BaseData.DataToString();
        }

        public SA1_ExtPositionMsg_CanBox DataToStruct()
        {
            return BaseData;
        }

        public override byte[] GetBinary()
        {
            MemoryStream FStream = new MemoryStream();
            BinaryWriter FBinaryWriter = new BinaryWriter(FStream);

            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.VehicleSpeedSensor));
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.EngineRPM));
            // Coolant temperature is written from its signed 16-bit value, matching how it is
            // read.
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.EngineCoolantTemperature));
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.VehicleVoltage));
            FBinaryWriter.Write(TByteArray.GetBytesSequela(BaseData.TotalMileage));
            // With a null MILCode no code bytes are written and the block is 12 bytes long. A
            // four-entry array adds 20 bytes.
            if (BaseData.MILCode != null)
            {
                foreach (string VMILCode in BaseData.MILCode)
                {
                    if (VMILCode != null && VMILCode != "")
                    {
                        byte[] FTempMILCode = System.Text.Encoding.ASCII.GetBytes(VMILCode);
                        MemoryStream CMILCodeStream = new MemoryStream();
                        CMILCodeStream.Write(FTempMILCode, 0, FTempMILCode.Length);
                        // A code shorter than 5 bytes is padded with 0x00, and only the first 5
                        // bytes are read back, so longer codes are cut to 5.
                        while (CMILCodeStream.Length < 5)
                        {
                            CMILCodeStream.WriteByte(0x00);
                        }
                        CMILCodeStream.Position = 0;
                        byte[] aMIL = new byte[5];
                        CMILCodeStream.Read(aMIL, 0, 5);
                        CMILCodeStream.Close();
                        FBinaryWriter.Write(aMIL);
                    }
                    else
                    {
                        // A null or empty code still fills a slot with five zero bytes, so the
                        // codes after it keep their positions.
                        byte[] aMIL=new byte[5];
                        FBinaryWriter.Write(aMIL);
                    }
                }
            }

            return FStream.ToArray();
        }
    }
}
