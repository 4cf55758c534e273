using System;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    #region J1939
    #region SU1_ExtPositionMsg_J1939_305
    /// <summary>
    /// 1.12.3.5 Extended Position Information Message - PGN: FF31 -J1939_305
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_305
    {
        //byte: Percent Brake Switch
        public Byte PBS;
        //byte: Fire Lamp
        public Byte FL;
        //byte: Engine Total Blow-By Pressure
        public Byte ETBP;
        //byte: Engine Intake Manifold #1 Temperature
        public Byte EIM1T;
        //ushort: Engine Fuel Rate
        public ushort EFR;
        //ushort: Engine Instantaneous Fuel Economy
        public ushort EIFE;
        //byte: Parking Brake Switch
        public Byte PS;
        //byte: Cruise Control
        public Byte CC;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo = strMsgInfo + PBS.ToString() + ",";
            strMsgInfo = strMsgInfo + FL.ToString() + ",";
            strMsgInfo = strMsgInfo + ETBP.ToString() + ",";
            strMsgInfo = strMsgInfo + EIM1T.ToString() + ",";
            strMsgInfo = strMsgInfo + EFR.ToString() + ",";
            strMsgInfo = strMsgInfo + EIFE.ToString() + ",";
            strMsgInfo = strMsgInfo + PS.ToString() + ",";
            strMsgInfo = strMsgInfo + CC.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1939_OBDDTC
    /// <summary>
    /// 1.12.3.6 Extended Position Information Message - PGN: FFB8 - J1939 OBD DTC
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDDTC
    {
        //byte： Number of DTC following
        public Byte NumberOfDTC;
        //array<ushort>： DTC
        public ushort[] DTCs;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += NumberOfDTC.ToString();
            if (DTCs != null)
                foreach (ushort dtc in DTCs)
                   strMsgInfo = strMsgInfo + "," + dtc.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #region SU1_ExtPositionMsg_J1939_OBDRPM
    /// <summary>
    /// 1.12.3.7 Extended Position Information Message - PGN: FFB9 - J1939 OBD RPM
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDRPM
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
    #region SU1_ExtPositionMsg_J1939_OBDECT
    /// <summary>
    /// 1.12.3.8 Extended Position Information Message - PGN: FFBA - J1939 OBD ECT
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDECT
    {
        //byte： temperature
        public Byte temperature;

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
    #region SU1_ExtPositionMsg_J1939_OBDPDL
    /// <summary>
    /// 1.12.3.9 Extended Position Information Message - PGN: FFBB - OBD Percentage Diagnostic Load
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDPDL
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
    #region SU1_ExtPositionMsg_J1939_OBDLFL
    /// <summary>
    /// 1.12.3.10 Extended Position Information Message - PGN: FFBD - J1939 OBD LFL
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDLFL
    {
        //Byte： Percent load at current speed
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
    #region SU1_ExtPositionMsg_J1939_OBDAFE
    /// <summary>
    /// 1.12.3.11 Extended Position Information Message - PGN: FFBF - J1939 OBD AFE
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDAFE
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
    #region SU1_ExtPositionMsg_J1939_OBDTFU
    /// <summary>
    /// 1.12.3.12 Extended Position Information Message - PGN: FFC0 - J1939 OBD TFU
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDTFU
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
    #region SU1_ExtPositionMsg_J1939_OBDJAD
    /// <summary>
    /// 1.12.3.13 Extended Position Information Message - PGN: FFC1 - J1939 OBD JAD
    /// </summary>
    public struct SU1_ExtPositionMsg_J1939_OBDJAD
    {
        //单位 Km/h
        //短整型（Short）:加速度
        public ushort Acceleration;

        /// <summary>
        /// 变量内容的输出
        /// </summary>
        /// <returns>变量内容的输出文本</returns>
        public string DataToString()
        {
            string strMsgInfo = "";
            strMsgInfo += Acceleration.ToString();
            return strMsgInfo;
        }
    }
    #endregion
    #endregion
}
