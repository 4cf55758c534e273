using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region J1708
    #region SU1_ExtPositionMsg_J1708_308
    /// <summary>
    /// 1.12.3.15 Extended Position Information Message - PGN: FFB0 - J1708 308
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_308
    {
        //RPM发动机转速
        //单位是转/分钟
        //短整型（Short）:Engine Speed, RPM – Revolutions per minute
        public ushort RS;
        //单位是 RPM
        //字节型（Byte）: 巡航系统设定，CCS - Cruise Control Set Speed -切诺基巡航设定（RPM），（巡航系统红灯闪约10秒后开始进入配置模式，此时（驾驶员）可以选择想要的巡航速度值），巡航系统设定最大的巡航速度。
        public Byte CCS;
        //Byte刹车开关,BSS – Brake switch state
        public Byte BSS;
        //末级气压,PAPP - Pressure,After pressure pump (aftercooler) – 末级气压,经过增压空气冷却器后进入进气歧管
        public Byte PAPP;
        //总的燃油消耗量,TFU – Total Fuel used 
        public uint TFU;
        //燃油液位Fuel Level
        public Byte FL;
        //瞬时油耗效率，ES – Economy instant – Miles/gallon gives 0.1 MPG(mile per gallon)瞬时油耗效率
        public ushort ES;
        //EOP - Pressure - Engine Oil Pressure – psi – 发动机机油的压强
        public Byte EOP;
        //TP- Temperature,Transmission Oil Pressure Temp ˚C
        public Byte TP;
        //CW – Cruise Status（1 = on, 2 = off, 3 = warning）
        public ushort CW;
        //TEH ／ - Engine Hours 发动机运转时间 单位是小时
        public uint TEH;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo = strMsgInfo + RS.ToString() + ",";
            strMsgInfo = strMsgInfo + CCS.ToString() + ",";
            strMsgInfo = strMsgInfo + BSS.ToString() + ",";
            strMsgInfo = strMsgInfo + PAPP.ToString() + ",";
            strMsgInfo = strMsgInfo + TFU.ToString() + ",";
            strMsgInfo = strMsgInfo + FL.ToString() + ",";
            strMsgInfo = strMsgInfo + ES.ToString() + ",";
            strMsgInfo = strMsgInfo + EOP.ToString() + ",";
            strMsgInfo = strMsgInfo + TP.ToString() + ",";
            strMsgInfo = strMsgInfo + CW.ToString() + ",";
            strMsgInfo += TEH.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_309
    /// <summary>
    /// 1.12.3.16 Extended Position Information Message - PGN: FFB1 – J1708 309
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_309
    {
        //车辆识别号Vehicle，VIN – Vehicle Identification number - 8个字符
        public string VIN;
        //油耗百分比Fuel Consumption percent Based on ECU Max Fuel.
        public Byte PECS;
        //ushort平均燃油经济性,AFE –Average Fuel Economy
        public ushort AFE;
        //每小时耗油量,MAF – 1 = Miles/h (0 - 500 miles per hour), 2 = Miles/gallon (0 - 500 miles per gallon),  3 = Miles/pound (0 - 500 pounds per mile)  4 = kilometers per hour (0 – 800 Km), 5 = Kilometers per liter (0-500kilometers per liter)
        public ushort MAF;
        //声明的总里程累计数，TVD - Total Vehicle Distance – Data gives trip mileage accumulated since it was last reset.  单位 是公里
        public uint TVD;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo = strMsgInfo + VIN + ",";
            strMsgInfo = strMsgInfo + PECS.ToString() + ",";
            strMsgInfo = strMsgInfo + AFE.ToString() + ",";
            strMsgInfo = strMsgInfo + MAF.ToString() + ",";
            strMsgInfo += TVD.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_310
    /// <summary>
    /// 1.12.3.17 Extended Position Information Message - PGN: FFB2 – J1708 310
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_310
    {
        //FR - Frequency - 机油变质传感器的频率ChemTrak
        public ushort FR;
        //TVH  - Total Vehicle Hours –总的空载运转时间
        public uint TVH;
        //PEL - Percent Engine Load - Based on ECU Max Horsepower –当前发动机转矩占最大转矩百分比
        public Byte PEL;
        //ECT - Engine Coolant Temp - Based on ECU Max Cooling temp -发动机温度冷却剂（＋）
        public Byte ECT;
        //BP2 - Brake Pedal Pressure2 –刹车系统二级刹车踏板压力
        public Byte BP2;
        //IMT - Intake Manifold Temp - ECU节气门前进气温度补偿±转化为温度
        public Byte IMT;
        //ACS - Actual Cruise Status（0 = off, 1 = cruise, 2 = warning）
        public Byte ACS;
        //PBSS- Percent Brake Switch State（0 = off, 1 = on, FF = N/A）
        public Byte PBSS;
        //BAP - Air Pressure - Primary Brake Reservoir Air Pressure – 一级刹车系统气罐气压±（转化为其值的）百分比
        public Byte BAP;
        //BPP- Brake Pedal Pressure – 刹车系统刹车踏板车压力百分比
        public Byte BPP;
        //BSP- Brake Speed - ECU Maximum Speed - Calculated from Pulse Interval 。
        //脉冲计算的刹车系统速度，
        //For Kitec Controller Only（单片机－495控制器）Brake Speed is Calculated from Approx. Wheel rpms.
        //刹车系统速度＝1.8*（轮旋转的RPM）
        public Byte BSP;
        //RSLS – Red Stop Lamp State (0 = off, 1 = on, FF = N/A) 停车信号红灯的状态
        public Byte RSLS;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo = strMsgInfo + FR.ToString() + ",";
            strMsgInfo = strMsgInfo + TVH.ToString() + ",";
            strMsgInfo = strMsgInfo + PEL.ToString() + ",";
            strMsgInfo = strMsgInfo + ECT.ToString() + ",";
            strMsgInfo = strMsgInfo + BP2.ToString() + ",";
            strMsgInfo = strMsgInfo + IMT.ToString() + ",";
            strMsgInfo = strMsgInfo + ACS.ToString() + ",";
            strMsgInfo = strMsgInfo + PBSS.ToString() + ",";
            strMsgInfo = strMsgInfo + BAP.ToString() + ",";
            strMsgInfo = strMsgInfo + BPP.ToString() + ",";
            strMsgInfo = strMsgInfo + BSP.ToString() + ",";
            strMsgInfo += RSLS.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_OBDDTC
    /// <summary>
    /// 1.12.3.18 Extended Position Information Message - PGN: FFB8 - J1708 OBD DTC
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_OBDDTC
    {
        //byte： Number of DTC following
        public Byte NumberOfDTC;
        //array<dwordt>： DTC
        public uint[] DTCs;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += NumberOfDTC.ToString();
            if (DTCs != null)
                foreach (uint dtc in DTCs)
                    strMsgInfo = strMsgInfo + "," + dtc.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_OBDRPM
    /// <summary>
    /// 1.12.3.19 Extended Position Information Message - PGN: FFB9 - J1708 OBD RPM
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_OBDRPM
    {
        //ushort： RPM
        public ushort RPM;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += RPM.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_OBDECT
    /// <summary>
    /// 1.12.3.20 Extended Position Information Message - PGN: FFBA - J1708 OBD ECT
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_OBDECT
    {
        //shor： temperature
        public Int16 temperature;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += temperature.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_OBDPDL
    /// <summary>
    /// 1.12.3.21 Extended Position Information Message - PGN: FFBB - OBD Percentage Diagnostic Load
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_OBDPDL
    {
        public Byte PedalPosition;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += PedalPosition.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_OBDLFL
    /// <summary>
    /// 1.12.3.22 Extended Position Information Message - PGN: FFBD - J1708 OBD LFL
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_OBDLFL
    {
        //Byte： Engine Percent Load at current speed
        public Byte FuelLevel;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += FuelLevel.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_OBDAFE
    /// <summary>
    /// 1.12.3.23 Extended Position Information Message - PGN: FFBF - J1708 OBD AFE
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_OBDAFE
    {
        //ushort： AFE
        public ushort AverageFuelEconomy;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += AverageFuelEconomy.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1708_OBDTFU
    /// <summary>
    /// 1.12.3.24 Extended Position Information Message - PGN: FFC0 - J1708 OBD TFU
    /// </summary>
    public struct SU1_ExtPositionMsg_J1708_OBDTFU
    {
        //Byte： Total Fuel Used
        public Byte FuelLevel;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += FuelLevel.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #endregion
}
