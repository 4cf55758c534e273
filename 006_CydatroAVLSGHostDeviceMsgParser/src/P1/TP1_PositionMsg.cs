/*
 * Defines value records for P1 device data: a position report, a text message, and one record per
 * device setting command. Each record's DataToString writes its fields in declaration order as
 * comma-separated text, with enums as their integer values and floats in the invariant culture.
 * SP1_PositionMsg may also append extended data after its last comma. Each command record has a
 * CompareTo that returns a Boolean, true only when every field it checks matches, rather than an
 * ordering. The records hold no shared state and need no call order.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.P1
{
    /// <summary>
    /// позиционые данные от устройства
    /// </summary>

    public struct SP1_PositionMsg
    {
        /// <summary>
        /// Public fields and no constructor, so a default record holds zeros, DateTime.MinValue for
        /// each time and a default ExtendPosData; DataToString writes whatever the fields hold.
        /// </summary>
        public UInt64 ModemID;
        public UInt16 MessageID;
        public System.DateTime GPSTime;
        /// <summary>
        /// Coordinates are single-precision floats, so they keep only about seven significant
        /// decimal digits.
        /// </summary>
        public float Latitude;
        public float Longitude;
        public int Altitude;
        public float Speed;
        public float Direction;
        public int Odometer;
        public float HDOP;
        public byte Satellites;
        public byte IOInput;
        public byte IOOutput;
        public byte VehicleStatus;
        public float AnalogInput1;
        public float AnalogInput2;
        public System.DateTime RTCTime;
        public System.DateTime SendingTime;

        public TP1_ExtendPosData ExtendPosData;

        /// <summary>
        /// Writes 18 values, each followed by a comma, so without extended data the text ends in a
        /// comma. When ExtendPosData is set, its text follows that comma directly.
        /// </summary>
        public String DataToString()
        {
            string sMsg = "";
            sMsg = sMsg + ModemID.ToString() + ",";
            sMsg = sMsg + MessageID.ToString() + ",";
            // In a .NET custom format, '/' and ':' stand for the current culture's date and time
            // separators, so these timestamps follow the thread culture. Each part is zero-padded,
            // for example 07:05:09.
            sMsg = sMsg + GPSTime.ToString("yyyy/MM/dd HH:mm:ss") + ",";
            // Floats are written with the invariant culture, so a decimal comma adds no field.
            sMsg = sMsg + Latitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Longitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Altitude.ToString() + ",";
            sMsg = sMsg + Speed.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Direction.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Odometer.ToString() + ",";
            sMsg = sMsg + HDOP.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Satellites.ToString() + ",";
            sMsg = sMsg + IOInput.ToString() + ",";
            sMsg = sMsg + IOOutput.ToString() + ",";
            sMsg = sMsg + VehicleStatus.ToString() + ",";
            sMsg = sMsg + AnalogInput1.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + AnalogInput2.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + RTCTime.ToString("yyyy/MM/dd HH:mm:ss") + ",";
            sMsg = sMsg + SendingTime.ToString("yyyy/MM/dd HH:mm:ss") + ",";

            // Extended data is appended only when present, and its layout comes from its own
            // DataToString.
            if (ExtendPosData != null)
            {
                sMsg += ExtendPosData.DataToString();
            }

            return sMsg;
        }
    }

    /// <summary>
    /// текстовые данные от устройства
    /// </summary>
    public struct SP1_TextMsg
    {
        /// <summary>
        /// LOCIdentify and LocMessageID are signed 32-bit values, while ModemID is unsigned 64-bit
        /// as in the position record; all are written as plain decimal.
        /// </summary>
        public Int32 LOCIdentify;
        public UInt64 ModemID;
        public System.DateTime GPSTime;
        public float Longitude;
        public float Latitude;
        public float Speed;
        public float Direction;
        public Int32 Altitude;
        public byte Satellites;
        public Int32 LocMessageID;
        public System.DateTime RTCTime;
        public String PhoneNumber;

        /// <summary>
        /// Writes twelve values. Longitude comes before Latitude here, the reverse of
        /// SP1_PositionMsg, because the order follows this struct's fields. PhoneNumber ends the
        /// text with no trailing comma.
        /// </summary>
        public String DataToString()
        {
            string sMsg = "";
            sMsg = sMsg + LOCIdentify.ToString() + ",";
            sMsg = sMsg + ModemID.ToString() + ",";
            sMsg = sMsg + GPSTime.ToString("yyyy/MM/dd HH:mm:ss") + ",";
            sMsg = sMsg + Longitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Latitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Speed.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Direction.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg = sMsg + Altitude.ToString() + ",";
            sMsg = sMsg + Satellites.ToString() + ",";
            sMsg = sMsg + LocMessageID.ToString() + ",";
            sMsg = sMsg + RTCTime.ToString("yyyy/MM/dd HH:mm:ss") + ",";
            sMsg += PhoneNumber.ToString();

            return sMsg;
        }
    }
    /// <summary>
    /// команды устройству
    /// </summary>
    public struct SP1_Command_SMSGP
    {
        /// <summary>
        /// Plain 32-bit integers; nothing in this struct checks their range.
        /// </summary>
        public Int32 Index;
        public Int32 Mode;

        public String DataToString()
        {
            // No padding or terminator: Index 2 and Mode 1 give "2,1".
            return Index.ToString() + "," + Mode.ToString();
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_SMSGP P1_Command_SMSGP)
        {
            if (P1_Command_SMSGP.Index == Index && P1_Command_SMSGP.Mode == Mode)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_IMEI
    {
        public String IMEI;

        public String DataToString()
        {
            // A null IMEI is written as an empty string, so DataToString never returns null.
            if (IMEI != null)
                return IMEI;
            else
                return "";
        }
        /// <summary>
        /// –≈јЋ»«ј÷»я
        /// </summary>
        public Boolean CompareTo(SP1_Command_IMEI P1_Command_IMEI)
        {

            // String.CompareTo is culture-sensitive, so equality follows the current culture's
            // rules. A null IMEI on this record sorts before any string and so never matches a set
            // one.
            if (P1_Command_IMEI.IMEI.CompareTo(IMEI) == 0)
                return true;
            else
                return false;
        }

    }

    public struct SP1_Command_ModemID
    {
        public UInt64 ModemID;  // uint64
        public String UserName; // max 82 char

        public String DataToString()
        {
            string sMsg = "";
            // A null UserName leaves the text ending in the comma, so ModemID 42 with no name
            // gives "42,".
            sMsg = sMsg + ModemID.ToString() + ",";
            if (UserName != null)
                sMsg += UserName.ToString();
            else
                sMsg += "";
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_ModemID P1_Command_ModemID)
        {
            // Because && short-circuits, the culture-sensitive UserName comparison runs only when
            // the ModemID values match.
            if (P1_Command_ModemID.ModemID == ModemID && P1_Command_ModemID.UserName.CompareTo(UserName) == 0)
                return true;
            else
                return false;
        }
    }

   
    public struct SP1_Command_Port
    {
        public UInt64 Port;   // UInt32 - от одного до четырех портов

        public String DataToString()
        {
            string sMsg = "";
            // The 64-bit port is written as plain decimal digits, so 5000 gives "5000".
            sMsg += Port.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_Port P1_Command_Port)
        {
            if (P1_Command_Port.Port == Port)
                return true;
            else
                return false;
        }
    }
    public struct SP1_Command_IPType
    {
        public enum EIPType { UDP = 0, TCP = 1 }
        public EIPType IPType;   // 0 - UDP; 1 - TCP

        public String DataToString()
        {
            string sMsg = "";
            // Casting to int writes the number, not the name, so even an undefined value such as
            // (EIPType)5 is written as "5".
            sMsg += ((int)IPType).ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_IPType P1_Command_IPType)
        {
            // Enum values are compared as stored, so (EIPType)5 matches only another 5.
            if (P1_Command_IPType.IPType == IPType)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_PWD
    {
        public String Password;

        public String DataToString()
        {
            string sMsg = "";
            // Appending a null string adds nothing, so a null Password gives an empty result.
            sMsg += Password;
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_PWD P1_Command_PWD)
        {
            // The argument's Password receives the CompareTo call, so it must be set; a null
            // Password on this record never matches a set one.
            if (P1_Command_PWD.Password.CompareTo(Password) == 0)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_SMSDST  // IP address or Phone Number
    {
        public String Address;    // it can be IP address or Phone Number

        public String DataToString()
        {
            string sMsg = "";
            // As with the password, a null Address yields an empty string, and the text is written
            // unchanged whether it holds an IP address or a phone number.
            sMsg += Address;
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_SMSDST P1_Command_SMSDST)
        {
            // The argument's Address receives the call, so it must be set; the match is
            // culture-sensitive like the other string checks here.
            if (P1_Command_SMSDST.Address.CompareTo(Address) == 0)
                return true;
            else
                return false;
        }
        

    }

    public struct SP1_Command_APN
    {
        public String APN;
        public String UserName;
        public String password;
        public String DataToString()
        {
            string sMsg = "";
            // Nulls become empty, so APN "internet" with no user name or password gives
            // "internet,,". The parts are not escaped, so none may contain a comma if the three
            // values are to stay apart.
            sMsg += APN + ",";
            sMsg += UserName + ",";
            sMsg += password;
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_APN P1_Command_APN)
        {
            // All three strings must match under culture-sensitive String.CompareTo, and each
            // argument field is the receiver, so none of them may be null.
            if (P1_Command_APN.APN.CompareTo(APN) == 0 && P1_Command_APN.UserName.CompareTo(UserName) == 0 && P1_Command_APN.password.CompareTo(password) == 0)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_Netcfg
    {
        public enum ERoamingAllowed { ALL = 0, SMS = 1, GPRS = 2, None = 3 }
        public enum EAutoSwitch { Disable = 0, Auto = 1 }
        public ERoamingAllowed RoamingAllowed;
        public EAutoSwitch AutoSwitch;
        
        public String DataToString()
        {
            string sMsg ="";
            // RoamingAllowed then AutoSwitch as numbers: GPRS with Auto gives "2,1", and None with
            // Disable gives "3,0".
            sMsg += ((int)RoamingAllowed).ToString() + ",";
            sMsg += ((int)AutoSwitch).ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_Netcfg P1_Command_Netcfg)
        {
            // RoamingAllowed is checked first, and AutoSwitch only if it matches.
            if (P1_Command_Netcfg.RoamingAllowed == RoamingAllowed && P1_Command_Netcfg.AutoSwitch == AutoSwitch)
                return true;
            else
                return false;
        }

    }

    public struct SP1_Command_SMSVIP
    {
        public Int32 Index;  // 1 - 10
        public String AuthorizedAddress;
        public byte EventReport; // 0 - disable; 1 - enable
        public byte MsgType; // 0 - Send long move back; 1 - Send short move back;

        public String DataToString()
        {
            string sMsg = "";
            // Four values in field order. Index 3, address "A", event reports on and MsgType 1
            // give "3,A,1,1".
            sMsg += Index.ToString() + ",";
            sMsg += AuthorizedAddress + ",";
            sMsg += EventReport.ToString() + ",";
            sMsg += MsgType.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_SMSVIP P1_Command_SMSVIP)
        {
            // AuthorizedAddress is compared, culture-sensitively, only after Index matches.
            if (P1_Command_SMSVIP.Index == Index && P1_Command_SMSVIP.AuthorizedAddress.CompareTo(AuthorizedAddress) == 0 && P1_Command_SMSVIP.EventReport == EventReport && P1_Command_SMSVIP.MsgType == MsgType )
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_URL
    {
        public String URL;        // 0 - 128 characters

        public String DataToString()
        {
            string sMsg = "";
            // A null URL gives an empty string.
            sMsg += URL;
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_URL P1_Command_URL)
        {
            // The argument's URL receives the CompareTo call, so it must be set before comparing.
            if (P1_Command_URL.URL.CompareTo(URL) == 0)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_HB
    {
        public enum EForced { NotRequire = 0, ServerRequire = 1 }
        public Int32   Period;
        public EForced Forced;

        public String DataToString()
        {
            string sMsg = "";
            // Period, then Forced as a number: a period of 60 with ServerRequire gives "60,1".
            sMsg += Period.ToString() + ",";
            sMsg += ((int)Forced).ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_HB P1_Command_HB)
        {
            if (P1_Command_HB.Period == Period && P1_Command_HB.Forced == Forced)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_ALT
    {
        public enum EMode { DisableAltimeter = 0, EnableAltimeter = 1 }
        public enum ECalibrateMode { NotCalibRate =0, GPRS=1, Height=2, Pressure=3}
        public EMode Mode;
        public ECalibrateMode CalibrateMode;
        public Int32 Height;
        public Int32 Pressure;

        public String DataToString()
        {
            string sMsg = "";
            // All four values are written whatever the modes are, so a default record gives
            // "0,0,0,0".
            sMsg += ((int)Mode).ToString() + ",";
            sMsg += ((int)CalibrateMode).ToString() + ",";
            sMsg += Height.ToString() + ",";
            sMsg += Pressure.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_ALT P1_Command_ALT)
        {
            // All four values take part, so two disabled records with different stored Height
            // values still differ.
            if ( P1_Command_ALT.Mode==Mode && P1_Command_ALT.CalibrateMode==CalibrateMode&& P1_Command_ALT.Height==Height && P1_Command_ALT.Pressure==Pressure)
                return true;
            else
                return false;
        }

    }

    public struct SP1_Command_PWON
    {
        public enum EMode {DisablePWON = 0, EnablePWON = 1 };
        public EMode Mode;
        public byte  Destination;

        public String DataToString()
        {
            string sMsg = "";
            // Mode as a number, then Destination: EnablePWON with destination 2 gives "1,2".
            sMsg += ((int)Mode).ToString() + ",";
            sMsg += Destination.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_PWON P1_Command_PWON)
        {
            if (P1_Command_PWON.Mode == Mode && P1_Command_PWON.Destination == Destination)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_AGPS
    {
        public enum EMode {DisableAGPS=0, EnableAGPS=1}
        public EMode Mode;
        public float Latitude;
        public float Longitude;
        public Int32 UpdateTime;

        public String DataToString()
        {
            string sMsg = "";
            sMsg += ((int)Mode).ToString() + ",";
            // Coordinates are written with the invariant culture, as the parser reads them.
            sMsg += Latitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg += Longitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg += UpdateTime.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_AGPS P1_Command_AGPS)
        {
            // Coordinates use exact float equality, so values that differ in any bit do not match.
            // A NaN coordinate makes the record unequal even to a copy of itself.
            if (P1_Command_AGPS.Mode == Mode && P1_Command_AGPS.Latitude == Latitude && P1_Command_AGPS.Longitude == Longitude && P1_Command_AGPS.UpdateTime == UpdateTime)
                return true;
            else
                return false;
        }

    }


    public struct SP1_Command_GPSMSG
    {
        public enum EMode {DisableGPSMSG=0, EnableGPSMSG =1}
        public EMode Mode;
        public byte Destination;

        public String DataToString()
        {
            string sMsg = "";
            // Same layout as SP1_Command_PWON: mode number, then Destination, so a default record
            // gives "0,0".
            sMsg += ((int)Mode).ToString() + ",";
            sMsg += Destination.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_GPSMSG P1_Command_GPSMSG)
        {
            if (P1_Command_GPSMSG.Mode == Mode && P1_Command_GPSMSG.Destination == Destination)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_MIC
    {
        public Int32 MIC;

        public String DataToString()
        {
            string sMsg = "";
            // Only the MIC number is written, with no separator, so 7 gives "7".
            sMsg += MIC.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_MIC P1_Command_MIC)
        {
            if (P1_Command_MIC.MIC == MIC)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_Batl
    {
        public byte BatteryEvent;    // 0 or 1;
        public Int32 ShutdownTime;   // 1-7 Day;   0 - Disable
        public float Voltage;

        public String DataToString()
        {
            string sMsg = "";
            // Three values; Voltage uses the invariant culture, so 3.7 is written as "3.7" on any
            // system.
            sMsg += BatteryEvent.ToString() + ",";
            sMsg += ShutdownTime.ToString() + ",";
            sMsg += Voltage.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_Batl P1_Command_Batl)
        {
            // Voltage takes no part here, so two records that differ only in Voltage compare as
            // equal.
            if (P1_Command_Batl.BatteryEvent == BatteryEvent && P1_Command_Batl.ShutdownTime == ShutdownTime)
                return true;
            else
                return false;
        }

    }

    public struct SP1_Command_PKey
    {
        /// <summary>
        /// Each key struct declares its own EPreAlarm. SP1_Command_PKey.EPreAlarm and
        /// SP1_Command_GKey.EPreAlarm are distinct types with the same values, so moving a setting
        /// between them needs a cast.
        /// </summary>
        public enum EPreAlarm { Vibrator = 0, Buzzer = 1 }
        public Int32 PressSec; // tenth of second
        public EPreAlarm PreAlarm;

        public String DataToString()
        {
            string sMsg = "";
            // PressSec, then the alarm kind as a number: 15 with Buzzer gives "15,1".
            sMsg += PressSec.ToString() + ",";
            sMsg += ((int)PreAlarm).ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_PKey P1_Command_PKey)
        {
            if (P1_Command_PKey.PressSec == PressSec && P1_Command_PKey.PreAlarm == PreAlarm)
                return true;
            else
                return false;
        }
    }


    public struct SP1_Command_GKey
    {
        public enum EPreAlarm { Vibrator = 0, Buzzer = 1 }
        public Int32 PressSec; // 0-120, 0-disable
        public EPreAlarm PreAlarm;

        public String DataToString()
        {
            string sMsg = "";
            // PressSec, then the alarm number: 0 with Vibrator gives "0,0".
            sMsg += PressSec.ToString() + ",";
            sMsg += ((int)PreAlarm).ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_GKey P1_Command_GKey)
        {
            if (P1_Command_GKey.PressSec == PressSec && P1_Command_GKey.PreAlarm == PreAlarm)
                return true;
            else
                return false;
        }

    }

    public struct SP1_Command_SKey
    {
        public enum EPreAlarm { Vibrator = 0, Buzzer = 1 }
        public Int32 PressSec;     // 1-10
        public Int32 PreAlarmSec;  // 0-10
        public EPreAlarm PreAlarm;

        public String DataToString()
        {
            string sMsg = "";
            // PressSec, PreAlarmSec, then the alarm kind: 3, 2 and Buzzer give "3,2,1".
            sMsg += PressSec.ToString() + ",";
            sMsg += PreAlarmSec.ToString() + ",";
            sMsg += ((int)PreAlarm).ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_SKey P1_Command_SKey)
        {
            if (P1_Command_SKey.PressSec == PressSec && P1_Command_SKey.PreAlarmSec == PreAlarmSec && P1_Command_SKey.PreAlarm == PreAlarm)
                return true;
            else
                return false;
        }

    }

    public struct SP1_Command_SOS
    {
        public enum ETracking { Disable = 0, Enable = 1 }
        public enum EAckMethod { Vibrator = 0, Buzzer = 1 }
        public ETracking Tracking;
        public byte      Destination;
        public byte      ACKMode;
        public EAckMethod AckMethod;

        public String DataToString()
        {
            string sMsg = "";
            // Four values in field order, with Tracking and AckMethod as numbers. Enable,
            // destination 1, ACK mode 0 and Buzzer give "1,1,0,1".
            sMsg += ((int)Tracking).ToString() + ",";
            sMsg += Destination.ToString() + ",";
            sMsg += ACKMode.ToString() + ",";
            sMsg += ((int)AckMethod).ToString();
            return sMsg;
        }


        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_SOS P1_Command_SOS)
        {
            if (P1_Command_SOS.Tracking == Tracking && P1_Command_SOS.Destination == Destination && P1_Command_SOS.ACKMode == ACKMode && P1_Command_SOS.AckMethod == AckMethod)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_Motion
    {
        public enum EMotionEnable { Disable = 0, Enable = 1 }
        public EMotionEnable MotionEnable;
        public byte Threshold;        // 1 ~ 10
        public byte DebounceTime;     // 1 - 5 y 10 - 0.5
        public byte DetectDuration;   // 1 ~ 10 seconds
        public byte NoMotion;         // 0 ~ 300 y tenth

        public String DataToString()
        {
            string sMsg = "";
            // Five values, the enable flag first as a number and the bytes as plain decimal, for
            // example "1,5,2,3,10".
            sMsg += ((int)MotionEnable).ToString() + ",";
            sMsg += Threshold.ToString() + ",";
            sMsg += DebounceTime.ToString()+ ",";
            sMsg += DetectDuration.ToString() + ",";
            sMsg += NoMotion.ToString();
            return sMsg;
        }


        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_Motion P1_Command_Motion)
        {
            // All five values take part, so records differing only in NoMotion do not match.
            if (P1_Command_Motion.MotionEnable == MotionEnable && P1_Command_Motion.Threshold == Threshold && P1_Command_Motion.DebounceTime == DebounceTime && P1_Command_Motion.DetectDuration == DetectDuration && P1_Command_Motion.NoMotion == NoMotion)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_Down
    {
        public byte TriggerMode; //Trigger Mode 0 or 1
        public byte Threshold;  //1~ 10
        public byte DetectDuration; //1~10

        public String DataToString()
        {
            string sMsg = "";
            // Three bytes in field order: trigger 1, threshold 4 and duration 6 give "1,4,6".
            sMsg += TriggerMode.ToString() + ",";
            sMsg += Threshold.ToString() + ",";
            sMsg += DetectDuration.ToString();
            return sMsg;
        }


        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_Down P1_Command_Down)
        {
            if (P1_Command_Down.TriggerMode == TriggerMode && P1_Command_Down.Threshold == Threshold && P1_Command_Down.DetectDuration == DetectDuration)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_GPSS
    {
        public enum EGPSEnable { Disable = 0, Enable = 1 }
        public Int32 TimeOut;           // 1 - 120 minutes
        public byte UpdateMode;        //1, 2, or 3 mode
        public Int32 UpdateInterval;   //1 - 32767  seconds
        public EGPSEnable GPSEnable;

        public String DataToString()
        {
            string sMsg = "";
            // GPSEnable is declared and written last, after the three timing values, so 30, 2, 60
            // and Enable give "30,2,60,1".
            sMsg += TimeOut.ToString() + ",";
            sMsg += UpdateMode.ToString() + ",";
            sMsg += UpdateInterval.ToString() + ",";
            sMsg += ((int)GPSEnable).ToString();
            return sMsg;
        }


        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_GPSS P1_Command_GPSS)
        {
            if (P1_Command_GPSS.TimeOut == TimeOut && P1_Command_GPSS.UpdateMode == UpdateMode && P1_Command_GPSS.UpdateInterval == UpdateInterval && P1_Command_GPSS.GPSEnable == GPSEnable)
                return true;
            else
                return false;
        }  
    }

    public struct SP1_Command_Hosts
    {
        public enum EFQDN { IP = 0, FQDN = 1 }
        public Int32                  Index; // 1 or 2
        public EFQDN                  FQDN;
        /// <summary>
        /// May be null; both DataToString and CompareTo handle that case.
        /// </summary>
        public System.Net.IPAddress  IPAddress;
        public UInt64 Port;

        public String DataToString()
        {
            string sMsg = "";
            sMsg += Index.ToString() + ",";
            sMsg += ((int)FQDN).ToString() + ",";
            if (IPAddress != null)
                sMsg += IPAddress.ToString() + ",";
            else
                sMsg += "0.0.0.0,";

            sMsg += Port.ToString();
            return sMsg;
        }


        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_Hosts P1_Command_Hosts)
        {
            // A null IPAddress matches only another null one. Addresses are compared by their
            // text form.
            if (P1_Command_Hosts.Index == Index && P1_Command_Hosts.FQDN == FQDN && Convert.ToString(P1_Command_Hosts.IPAddress).CompareTo(Convert.ToString(IPAddress)) == 0 && P1_Command_Hosts.Port == Port)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_Getpds
    {
        public Int32 Option;
        public Int32 Duration;
        /// <summary>
        /// Date and time parts are separate bytes, and no DateTime is built from them here.
        /// </summary>
        public byte Year;
        public byte Month;
        public byte Day;
        public byte Hour;
        public byte Minute;

        public String DataToString()
        {
            string sMsg = "";
            // Seven numbers without zero padding, so Month 3 and Minute 5 are written "3" and "5",
            // not "03" and "05".
            sMsg += Option.ToString() + ",";
            sMsg += Duration.ToString() + ",";
            sMsg += Year.ToString() + ",";
            sMsg += Month.ToString() + ",";
            sMsg += Day.ToString() + ",";
            sMsg += Hour.ToString() + ",";
            sMsg += Minute.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_Getpds P1_Command_Getpds)
        {
            if (P1_Command_Getpds.Option == Option 
                && P1_Command_Getpds.Duration == Duration 
                && P1_Command_Getpds.Year == Year 
                && P1_Command_Getpds.Month == Month 
                && P1_Command_Getpds.Day == Day 
                && P1_Command_Getpds.Hour == Hour 
                && P1_Command_Getpds.Minute == Minute)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_PDSR
    {
        public byte   Mode; //  1 ¬ 5
        public Int32 MinimumTime; // 1- 30 minutes
        public Int32 Distance;
        public byte Destination;
        public Int32 TimeMultiplier; // * 2 - 4 - 8
        public Int32 IgnoreGPS;

        public String DataToString()
        {
            string sMsg = "";
            // Six values in field order: mode 1, time 5, distance 100, destination 0, multiplier 2
            // and IgnoreGPS 0 give "1,5,100,0,2,0".
            sMsg += Mode.ToString() + ",";
            sMsg += MinimumTime.ToString() + ",";
            sMsg += Distance.ToString() + ",";
            sMsg += Destination.ToString() + ",";
            sMsg += TimeMultiplier.ToString() + ",";
            sMsg += IgnoreGPS.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_PDSR P1_Command_PDSR)
        {
            if (P1_Command_PDSR.Mode == Mode 
                && P1_Command_PDSR.MinimumTime == MinimumTime 
                && P1_Command_PDSR.Distance == Distance 
                && P1_Command_PDSR.Destination == Destination 
                && P1_Command_PDSR.TimeMultiplier == TimeMultiplier
                && P1_Command_PDSR.IgnoreGPS == IgnoreGPS)
                return true;
            else
                return false;
        }

    }

    public struct SP1_Command_SGFSet
    { 
        public enum EMode {Disable=0, TurnOnGPSWhileMotionDetected = 1, UsingMotionDetectedInsteadOfGPS = 2}
        public EMode Mode;
        public Int32 sec;

        public String DataToString()
        {
            string sMsg = "";
            // Mode as a number, then sec: UsingMotionDetectedInsteadOfGPS with 30 gives "2,30".
            sMsg += ((int)Mode).ToString() + ",";
            sMsg += sec.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_SGFSet P1_Command_SGFSet)
        {
            if (P1_Command_SGFSet.Mode == Mode 
                && P1_Command_SGFSet.sec == sec)
                return true;
            else
                return false;
        }
    }

    public struct SP1_Command_SGF
    {        
        public Int32 Radius;
        public Int32 Delay;
        public Int32 Destination;

        public String DataToString()
        {
            string sMsg = "";
            // Three plain integers in field order, for example "200,10,1".
            sMsg += Radius.ToString() + ",";
            sMsg += Delay.ToString() + ",";
            sMsg += Destination.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_SGF P1_Command_SGF)
        {
            if (P1_Command_SGF.Radius == Radius
                && P1_Command_SGF.Delay == Delay
                && P1_Command_SGF.Destination == Destination)
                return true;
            else
                return false;
        }
        
    }

    public struct SP1_Command_GF
    {        
        public Int32 Index;
        public Int32 Type;
        /// <summary>
        /// Single-precision coordinates, so a longitude like 121.5678912 keeps only about seven
        /// significant digits.
        /// </summary>
        public float Latitude;
        public float Longitude;
        public Int32 Entry_Radius;
        public Int32 Exit_Radius;
        public byte  Destination;
        public Int32 Delay;
        public String GeoFenceName;
        public byte  ReportType;

        public String DataToString()
        {
            string sMsg = "";
            // Ten values in field order. GeoFenceName is written as is, a null name giving an
            // empty field, so it must contain no comma for ReportType to stay the tenth value.
            sMsg += Index.ToString() + ",";
            sMsg += Type.ToString() + ",";
            // Coordinates are written with the invariant culture, as the parser reads them.
            sMsg += Latitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg += Longitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",";
            sMsg += Entry_Radius.ToString() + ",";
            sMsg += Exit_Radius.ToString() + ",";
            sMsg += Destination.ToString() + ",";
            sMsg += Delay.ToString() + ",";
            sMsg += GeoFenceName + ",";
            sMsg += ReportType.ToString();
            return sMsg;
        }

        /// <summary>
        /// »——Ћ≈ƒќ¬јЌ»≈
        /// </summary>
        public Boolean CompareTo(SP1_Command_GF P1_Command_GF)
        {
            // Coordinates use exact float equality, and GeoFenceName uses the string == operator.
            // That is an ordinal match in which two null names are equal, unlike the
            // String.CompareTo used elsewhere in this file.
            if (P1_Command_GF.Index == Index
                && P1_Command_GF.Type == Type
                && P1_Command_GF.Latitude == Latitude
                && P1_Command_GF.Longitude == Longitude
                && P1_Command_GF.Entry_Radius == Entry_Radius
                && P1_Command_GF.Exit_Radius == Exit_Radius
                && P1_Command_GF.Destination == Destination
                && P1_Command_GF.Delay == Delay
                && P1_Command_GF.GeoFenceName == GeoFenceName
                && P1_Command_GF.ReportType == ReportType)
                return true;
            else
                return false;
        }



    }
}
