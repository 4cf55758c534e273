using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// CSQ is not written by DataToString. FuelData adds three comma-separated values in the
    /// middle, so the output always has seven fields.
    /// </summary>
    public struct SU1_ExtPositionMsg_ReportExtra	//U1_OBDLIVE	0x81
    {
        public ushort ExtraDataMask;	//Extra Data Mask
        public ushort MainVoltage;		//Range:0-1000(optional) Units:Volts
        public ushort BatteryVoltage;	//Range:0-1000(optional) Units:Volts
        public SU1_ExtPositionMsg_FUEL FuelData;
        public uint Inpulse1Counter;	//Range:0-UINT32_MAX(optional) Units:Count
        public byte CSQ;				//Range:0-31(optional) Units:RSSI
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += ExtraDataMask.ToString() + ",";
            HexPDUStr += MainVoltage.ToString() + ",";
            HexPDUStr += BatteryVoltage.ToString() + ",";
            HexPDUStr += FuelData.DataToString() + ",";
            HexPDUStr += Inpulse1Counter.ToString();

            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_GeoFence	//U1_OBD_GEO_ALERT	0x83
    {
        public byte GeoFenceIndex;	//Range:0-255(optional) Unit:Index
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += GeoFenceIndex.ToString();
            return HexPDUStr;
        }
    }
    /// <summary>
    /// Calls ToString on RFID, so a null RFID throws here.
    /// </summary>
    public struct SU1_ExtPositionMsg_RFID	////U1_OBD_RFID	0x85
    {
        public string RFID;			//String Format (must end with \0) (optional)
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += RFID.ToString();
            return HexPDUStr;
        }
    }
    /// <summary>
    /// Calls ToString on IButtonID, so a null IButtonID throws here.
    /// </summary>
    public struct SU1_ExtPositionMsg_IButton	////U1_OBD_IBUTTON	0x8b
    {
        public string IButtonID;	//String format, ends with \0	(optional)
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += IButtonID.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_FUEL		//U1_OBD_FUEL	0x8d
    {
        public ushort Frequency;    //Fuel Data Frequency(Hz)
        public ushort Temperature;  //Temperature (C)
        public ushort TankLevel;    //Tank Level (% 0 - 100)
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Frequency.ToString() + ",";
            HexPDUStr += Temperature.ToString() + ",";
            HexPDUStr += TankLevel.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_BarCode	//U1_OBD_BAR_CODE	0x8f
    {
        public string BarCode;  //Null terminator
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += BarCode;
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_TemperatureSensor	//U1_OBD_TEMPERATURE	0x91
    {
        public ulong SensorID;
        public int SensorTemperature;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += SensorID.ToString() + ",";
            HexPDUStr += SensorTemperature.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_EngineAlert	//U1_OBD_H_BAT_VOLTAGE	0x9b
    {
        public ushort ExtVoltage;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += ExtVoltage.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_SpeedAlert	//U1_OBD_MPH_D_THRESHOLD	0x9d
    {
        public ushort MaxSpeed;
        public ushort AvgSpeed;
        public ushort Duration;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += MaxSpeed.ToString() + ",";
            HexPDUStr += AvgSpeed.ToString() + ",";
            HexPDUStr += Duration.ToString();
            return HexPDUStr;
        }
    }
    /// <summary>
    /// The output always ends with a trailing comma.
    /// </summary>
    public struct SU1_ExtPositionMsg_PowerAlert	//U1_OBD_L_BAT_VOLTAGE	0x9f
    {
        public ushort MainVoltage;		//Vehicle Power Voltage (mVolt)
        public ushort BatteryVoltage;	//Battery Voltage (mVolt) 0xffff – NA
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += MainVoltage.ToString() + ",";
            HexPDUStr += BatteryVoltage.ToString() + ",";
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_ImpactDetectedAlert	//U1_OBD_IMPACT_ALERT	0x99
    {
        public sbyte XAsis;
        public sbyte YAsis;
        public sbyte ZAsis;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += XAsis.ToString() + ",";
            HexPDUStr += YAsis.ToString() + ",";
            HexPDUStr += ZAsis.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_Idle	//U1_OBD_IDLE	0xb1
    {
        public ushort IdleDuration;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += IdleDuration.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_J1979	//U1_OBD_J1979	0xb3 (Receiving and Interpreting SAE J1979 Data,SAE J1979)
    {
        public byte MILS;   //MILS engine control module, MIL is on (malfunction indicator lamp)  Range: 0x00-0xFF
        public byte CELV;   //Calculated Engine Load Value Range: 0-100% (<255=NA)
        public byte ECT;    //Engine Coolant Temperature Range: -40-215 C (Off-0)
        public byte FP;     //Fuel pressure Range: 0-765 kPa (<255=NA)
        public byte IMAP;   //Intake Manifold Air Pressure 0-765 kPa (<255=NA)
        public ushort ERPM; //Engine RPM Range:0-65,535 RPM (<65535=NA)
        public byte VS;     //Vehicle Speed Sensor Range: 0 - 255 km/h 
        public byte IAT;    //Intake Air Temperature -40 - 215 C (Off - 0)
        public ushort MAFAFR;//Mass Air Flow Air Flow Range: 655.35 -> grams/sec (65535=NA,65530=VV)
        public byte TP;     //Throttle Position Range: 0-100% (<255=NA)
        public ushort RTSES;//Run Time Since Engine Start Range: 0-65,535 seconds (65535=NA)
        public ushort DTWMILO;//Distance Traveled While MIL is On Range: 0-65,535 km (Engine Light Off - 0) (<65535=NA)
        public byte FLI;    //Fuel Tank Level Input: 0-100% (<255=NA)
        public byte BP;     //Barometric Pressure Range: 0-255 bar (<255=NA)
        public ushort CMV;  //Control Module Voltage Range: 0-65.535 Volts (65535=NA)
        public byte AAT;    //Ambient Air Temperature Range: -40-215 C (Off-0)
        public byte APP;    //Accelerator Pedal Position Range: 0-100% (<255=NA)
        public ushort TFU;  //Trip Fuel Usage Range: 0-6375 liters (65535=NA)
        public ushort OBDO;  //Odometer Range: 0-1 miles (<65535=NA)

        /// <summary>
        /// Writes all nineteen fields as raw stored numbers, without applying the ranges or units
        /// noted on the fields.
        /// </summary>
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += MILS.ToString() + ",";
            HexPDUStr += CELV.ToString() + ",";
            HexPDUStr += ECT.ToString() + ",";
            HexPDUStr += FP.ToString() + ",";
            HexPDUStr += IMAP.ToString() + ",";
            HexPDUStr += ERPM.ToString() + ",";
            HexPDUStr += VS.ToString() + ",";
            HexPDUStr += IAT.ToString() + ",";
            HexPDUStr += MAFAFR.ToString() + ",";
            HexPDUStr += TP.ToString() + ",";
            HexPDUStr += RTSES.ToString() + ",";
            HexPDUStr += DTWMILO.ToString() + ",";
            HexPDUStr += FLI.ToString() + ",";
            HexPDUStr += BP.ToString() + ",";
            HexPDUStr += CMV.ToString() + ",";
            HexPDUStr += AAT.ToString() + ",";
            HexPDUStr += APP.ToString() + ",";
            HexPDUStr += TFU.ToString() + ",";
            HexPDUStr += OBDO.ToString();
            return HexPDUStr;
        }
    }
    /// <summary>
    /// Written as "code(text)" rather than comma separated. For example, DTC 1234 and TroubleCode
    /// "P0420" give "1234(P0420)".
    /// </summary>
    public struct SU1_ExtPositionMsg_J1979_OBDDTC	//U1_OBD_J1979_ADTC	0xb3 (Receiving and Interpreting SAE J1979 Data,SAE J1979)
    {
        public ushort DTC;    //Diagnostic Trouble Code
        public string TroubleCode;    //Diagnostic Trouble Code

        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += DTC.ToString() + "(";
            HexPDUStr += TroubleCode + ")";
            return HexPDUStr;
        }
    }

    public struct SU1_ExtPositionMsg_J1939_301	//U1_OBD_J1939_301	0xd1 ,J1939 PGN:FEEE (Engine Temperature 1, as defined by SAE J1939-71),SPN:110,174,175,441
    {
        public byte APP1;   //Accelerator Pedal Position 1 Range:0-100% (<255=NA)
        public byte FL;     //Fuel Level Range:0-100% (<255=NA)
        public byte ETBP;   //Engine Turbo Boost Pressure Range:0-500kpa (<255=NA)
        public byte ECT;    //Engine Coolant Temperature Range:-40-215 C (0x00=Off,<255=NA)
        public ushort EOT1; //Engine Oil Temperature 1 Range:-273-1734.96(0x0000=Off,<65535=NA)
        public ushort EFR;  //Engine Fuel Rate Range: 0 - 3212.75L/H
        public ushort ES;   //ENGINE SPEED Range: 0 - 8031.88 rpm (<65535=NA)
        public ushort AW;   //ACTUAL TORQUE Range: -125-125% of actual engine percent torque TRQe0x0000=Off

        public uint HRTVD;  //Range: 0-2105540607.5
        public ushort TVS;  //TACHOGRAPH VEHICLE SPEED Range: 0 – 250.996 kph (<65535=NA)
        public uint ADTC;   //TROUBLE CODE

        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += APP1.ToString() + ",";
            HexPDUStr += FL.ToString() + ",";
            HexPDUStr += ETBP.ToString() + ",";
            HexPDUStr += ECT.ToString() + ",";
            HexPDUStr += EOT1.ToString() + ",";
            HexPDUStr += EFR.ToString() + ",";
            HexPDUStr += ES.ToString() + ",";
            HexPDUStr += AW.ToString() + ",";
            HexPDUStr += HRTVD.ToString() + ",";
            HexPDUStr += TVS.ToString() + ",";
            HexPDUStr += ADTC.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_J1939_302	//U1_OBD_J1939_302	0xd3 ,J1939 PGN:F003 (Electronic Engine Controller 2, as defined by SAE J1939),SPN:91,92,513)
    {
        public byte APP1;   //Accelerator Pedal Position 1 Range:0-100% (<255=NA)
        public ushort ES;   //ENGINE SPEED Range: 0 - 8031.88 rpm (<65535=NA)
        public byte BPP;    //Brake Percent Torque Range: 0-125% (<255=NA)
        public byte ALBA;   //Accelerator Lin Brake Status(0=Off,1=On,<255=NA)
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += APP1.ToString() + ",";
            HexPDUStr += ES.ToString() + ",";
            HexPDUStr += BPP.ToString() + ",";
            HexPDUStr += ALBA.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_J1939_303	//U1_OBD_J1939_303	0xd5 ,J1939 PGN:FEE0 (Vehicle Distance, as defined by SAE J1939),SPN:244,245,917) 4 -> 917
    {
        public uint HRTVD;  //Range: 0-4,211,081,215 km
        public byte PAOTAP; //Park/Operational/Temp Alarm/Protect Byte0
        public uint Tachograph; //PGN: FEE5(SPN:1562)
        public ushort TVS;  //TACHOGRAPH VEHICLE SPEED Range: 0 – 250.996 kph (<65535=NA)
        public byte DC1;    //Driver Card Present Byte3
        public byte FSII;   //Fuel Shutoff Indicator(0-Off,1-On,<255=NA) Internal Data
        public ulong DC2;   //Driver Card 2 Present Byte5

        /// <summary>
        /// PAOTAP, DC1 and DC2 are not written. The output has four fields.
        /// </summary>
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += HRTVD.ToString() + ",";
            HexPDUStr += Tachograph.ToString() + ",";
            HexPDUStr += TVS.ToString() + ",";
            HexPDUStr += FSII.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_ExtPositionMsg_J1939_304	//U1_OBD_J1939_304	0xd7 ,J1939 PGN:FEEE (Engine Temperature 1, as defined by SAE J1939-71),SPN:110,174,235,250,917) 7 -> 917
    {
        public byte ECT;   //G-d3计数,Engine Coolant Temperature Range:-40-215 C (0x00=Off,<255=NA)
        public ushort EOT1; //Engine Oil Temperature 1 Range:-273-1734.96(0x0000=Off,<65535=NA)

        public uint ETHOO;   //G-d5计数,engine total hours in operation in supplied period
        public uint ETFU;    //G-d5计数,engine total used of fuel in supplied period
        public ushort AW;   //G-d5计数,ACTUAL TORQUE Range: -125-125% of actual engine percent torque TRQe0x0000=Off

        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += ECT.ToString() + ",";
            HexPDUStr += EOT1.ToString() + ",";
            HexPDUStr += ETHOO.ToString() + ",";
            HexPDUStr += ETFU.ToString() + ",";
            HexPDUStr += AW.ToString();
            return HexPDUStr;
        }
    }
}
