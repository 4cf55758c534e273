/*
 * Value types for U1 device command parameters, each holding the fields of one command and turning
 * them into comma-separated decimal text through DataToString. Most of them also offer a CompareTo
 * that returns a bool match test over their fields rather than an ordering. Enums are written as
 * their integer values and strings as they stand. Bools are written as 1 or 0, except in
 * SU1_Command_Fuel. SU1_Command_GF is the one class among them; it holds an array of
 * SU1_Command_GF_Vertices and hands each vertex's text and comparison to that struct.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// Holds the message format of a command; DataToString writes ASCII as 0 and BINARY as 1.
    /// </summary>
    public struct SU1_Command_FormatType
    {
        /// <summary>
        /// The numbers sent come from declaration order, so reordering or inserting members changes
        /// the text every caller produces.
        /// </summary>
        public enum EFormatType
        {
            ASCII,
            BINARY
        };
        public EFormatType FormatType;
        public string DataToString()
        {
            string HexPDUStr = "";
            // The cast makes the number appear in the text; ToString on the enum itself would give
            // the member name, e.g. BINARY instead of 1.
            HexPDUStr += ((int)FormatType).ToString();
            return HexPDUStr;
        }
        /// <summary>
        /// Despite its name this is an equality test: true only when both hold the same format.
        /// </summary>
        public bool CompareTo(SU1_Command_FormatType U1_Command_FormatType)
        {
            if (U1_Command_FormatType.FormatType == FormatType)
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Holds a modem identifier as an unsigned 64-bit number, written in plain decimal without
    /// leading zeros.
    /// </summary>
    public struct SU1_Command_ModemID
    {
        public ulong ModemID;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += ModemID.ToString();
            return HexPDUStr;
        }
        /// <summary>
        /// Compares the numeric values, so two identifiers match exactly when their numbers are
        /// equal.
        /// </summary>
        public bool CompareTo(SU1_Command_ModemID U1_Command_ModemID)
        {
            if (U1_Command_ModemID.ModemID == ModemID)
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Holds the transport choice; DataToString writes UDP as 0 and TCP as 1, following the
    /// declaration order of EIPType.
    /// </summary>
    public struct SU1_Command_IPType
    {
        public enum EIPType
        {
            UDP,
            TCP
        };
        public EIPType IPType;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += ((int)IPType).ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_IPType U1_Command_IPType)
        {
            if (U1_Command_IPType.IPType == IPType)
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Holds a destination address as text that is written unchanged; a null Address concatenates
    /// as empty text, so DataToString then returns "".
    /// </summary>
    public struct SU1_Command_SMSDST
    {
        public string Address;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Address;
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_SMSDST U1_Command_SMSDST)
        {
            // string.CompareTo is called on the argument's Address, so that field must not be null
            // or a NullReferenceException escapes. A null Address on this side compares as unequal
            // and gives false.
            if (U1_Command_SMSDST.Address.CompareTo(Address) == 0)
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Joins the APN, user name and password with commas, always three fields; null members become
    /// empty fields, e.g. APN "internet" with the others null gives "internet,,".
    /// </summary>
    public struct SU1_Command_APN
    {
        public string APN;
        public string UserName;
        public string password;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += APN + ",";
            HexPDUStr += UserName + ",";
            HexPDUStr += password;
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_APN U1_Command_APN)
        {
            try
            {
                // A field of the argument holding the literal text NULL matches any value on this
                // side, e.g. an argument of APN "internet", UserName "NULL", password "NULL"
                // matches every instance whose APN is "internet". The non-short-circuit &
                // evaluates all three tests.
                if (((U1_Command_APN.APN.CompareTo(APN) == 0) || (U1_Command_APN.APN == "NULL")) &
                    ((U1_Command_APN.UserName.CompareTo(UserName) == 0) || (U1_Command_APN.UserName == "NULL")) &
                    ((U1_Command_APN.password.CompareTo(password) == 0) || (U1_Command_APN.password == "NULL"))
                    )
                    return true;
                else
                    return false;
            }
            catch
            {
                // Reached when a field of the argument is null, because CompareTo is called on it
                // before the NULL wildcard is checked; the exception becomes a plain false.
                return false;           
            }
        }
    }


    /// <summary>
    /// Holds a trouble-code pair written as "DTC,TroubleCode", both as stored text.
    /// </summary>
    public struct SU1_Command_OBDGDTC
    {
        public string DTC;
        public string TroubleCode;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += DTC + ",";
            HexPDUStr += TroubleCode;
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_OBDGDTC U1_Command_OBDGDTC)
        {
            // Both strings of the argument must be non-null, since CompareTo is called on them and
            // there is no catch here; && stops at the first difference.
            if ((U1_Command_OBDGDTC.DTC.CompareTo(DTC) == 0) && (U1_Command_OBDGDTC.TroubleCode.CompareTo(TroubleCode) == 0))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Holds network settings written as three decimal fields: roaming choice, auto-switch choice
    /// and ReduceSMS.
    /// </summary>
    public struct SU1_Command_Netcfg
    {
        /// <summary>
        /// Written as 0 for ALL, 1 for SMS, 2 for GPRS and 3 for None, by declaration order.
        /// </summary>
        public enum ERoamingAllowed
        {
            ALL,
            SMS,
            GPRS,
            None
        };

        public enum EAutoSwitch
        {
            Disable,
            Auto
        };
        public ERoamingAllowed RoamingAllowed;
        public EAutoSwitch AutoSwitch;
        public Byte ReduceSMS;
        public string DataToString()
        {
            string HexPDUStr = "";
            // Example: RoamingAllowed GPRS, AutoSwitch Auto and ReduceSMS 3 give "2,1,3".
            HexPDUStr += ((int)RoamingAllowed).ToString() + ",";
            HexPDUStr += ((int)AutoSwitch).ToString() + ",";
            HexPDUStr += ReduceSMS.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_Netcfg U1_Command_Netcfg)
        {
            if ((U1_Command_Netcfg.RoamingAllowed == RoamingAllowed) &&
                (U1_Command_Netcfg.AutoSwitch == AutoSwitch) &&
                (U1_Command_Netcfg.ReduceSMS == ReduceSMS))
                return true;
            else
                return false;
        }
    }
    /// <summary>
    /// A geofence definition; Type decides whether the text carries two radii or a vertex count,
    /// and the optional vertex array can follow. Being a class, a null instance passed to CompareTo
    /// throws instead of comparing.
    /// </summary>
    public class SU1_Command_GF
    {
        public int Index;
        public int Prefix;
        public int Type;
        public int Delay;
        public int MinMovement;
        public int Entry_Radius;
        public int Exit_Radius;
        public int VerticeCount;
        /// <summary>
        /// May be null; DataToString and CompareTo both accept that. VerticeCount is a separate
        /// field and is not derived from this array's length.
        /// </summary>
        public SU1_Command_GF_Vertices[] GF_Vertices;

        /// <summary>
        /// Builds a header of Index, Prefix, Type, Delay and MinMovement, then the shape fields,
        /// then the vertices when WithVertices is true.
        /// </summary>
        public string DataToString(bool WithVertices)
        {
            string HexPDUStr = "";
            HexPDUStr += Index.ToString() + ",";
            HexPDUStr += Prefix.ToString() + ",";
            HexPDUStr += Type.ToString() + ",";
            HexPDUStr += Delay.ToString() + ",";
            HexPDUStr += MinMovement.ToString() + ",";
            // A circle ends the header with Entry_Radius and Exit_Radius, e.g. "...,10,100,120",
            // giving seven fields. Any other Type ends with VerticeCount, giving six fields.
            if (Type == (int)EGHost_GF_Type.Circle)
            {
                HexPDUStr += Entry_Radius.ToString() + ",";
                HexPDUStr += Exit_Radius.ToString();
            }
            else
                HexPDUStr += VerticeCount.ToString();

            // Each vertex is appended after its own comma. With WithVertices false or a null
            // array, the result is the header alone.
            if (WithVertices)
            {
                if (GF_Vertices != null)
                {
                    foreach (SU1_Command_GF_Vertices Vertices in GF_Vertices)
                    {
                        HexPDUStr += ",";
                        HexPDUStr += Vertices.DataToString();
                    }
                }
            }
            return HexPDUStr;
        }


        public bool CompareTo(SU1_Command_GF U1_Command_GF)
        {
            // The five common fields are joined with non-short-circuit &, so all of them are read
            // before deciding.
            if ((U1_Command_GF.Index == Index) & (U1_Command_GF.Prefix == Prefix)
                & (U1_Command_GF.Type == Type)
                & (U1_Command_GF.Delay == Delay)
                & (U1_Command_GF.MinMovement == MinMovement))
            {
                // Radii are compared only for circles and VerticeCount only for other types, so a
                // difference in the field of the other shape does not cause a mismatch.
                if (Type == (int)EGHost_GF_Type.Circle)
                {
                    if ((U1_Command_GF.Entry_Radius == Entry_Radius) &&
                        (U1_Command_GF.Exit_Radius == Exit_Radius))
                    {
                       
                    }
                    else
                        return false;
                }
                else
                {
                    if (U1_Command_GF.VerticeCount == VerticeCount)
                    {

                    }
                    else
                        return false;
                }
                // Vertices are skipped if either GF_Vertices array is null.
                if (GF_Vertices != null && U1_Command_GF.GF_Vertices != null &&
                    GF_Vertices.Length == U1_Command_GF.GF_Vertices.Length)
                {
                    // Runs only when both arrays exist and have the same length. Arrays of
                    // different lengths also skip it, so the answer then rests on the header
                    // fields alone.
                    for (int i = 0; i < GF_Vertices.Length; i++)
                    {
                        // Vertices are paired by position; the first pair that fails the vertex
                        // test ends the comparison with false.
                        if (!GF_Vertices[i].CompareTo(U1_Command_GF.GF_Vertices[i]))
                            return false;
                    }
                }
                // True when the header matched and the vertex loop found no difference or did not
                // run.
                return true;
            }
            else
            {
                return false;
            }
        }
    }

    /// <summary>
    /// One geofence vertex, written as Index, an optional No, then Latitude and Longitude; the
    /// float text follows the current culture's number format.
    /// </summary>
    public struct SU1_Command_GF_Vertices
    {
        public int Index;
        public int No;
        public float Latitude;
        public float Longitude;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Index.ToString() + ",";

            // No appears only when positive, so a vertex with No 0 produces three fields and one
            // with No 3 produces four.
            if (No > 0)
            {
                HexPDUStr += No.ToString() + ",";
            }
            HexPDUStr += Latitude.ToString() + ",";
            HexPDUStr += Longitude.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_GF_Vertices U1_Command_GF_Vertices)
        {
            int iLatDiff;
            int iLngDiff;

            if (U1_Command_GF_Vertices.Index == Index)
            {
                // No is checked only when this instance's No is positive; otherwise the argument's
                // No is ignored.
                if (No > 0)
                {
                    if (U1_Command_GF_Vertices.No != No)
                    {
                        return false;
                    }
                }
                
                // Each coordinate is scaled by 10000, truncated to int and compared by magnitude,
                // so the sign is not considered. Example: 25.03301 becomes 250330 and 25.03312
                // becomes 250331, a difference of 1; 25.0334 becomes 250334, a difference of 4.
                iLatDiff = Math.Abs((int)(U1_Command_GF_Vertices.Latitude * 10000)) - Math.Abs((int)(Latitude * 10000));
                iLngDiff = Math.Abs((int)(U1_Command_GF_Vertices.Longitude * 10000)) - Math.Abs((int)(Longitude * 10000));
                // True only when both the latitude and the longitude difference are at most one
                // scaled unit, so the first example above matches and the second does not.
                if (Math.Abs(iLatDiff) <= 1 && Math.Abs(iLatDiff) <= 1 && Math.Abs(iLngDiff) <= 1 && Math.Abs(iLngDiff) <= 1)
                    return true;
                else
                    return false;
            }
            else
            {
                return false;
            }
        }
    }


    /// <summary>
    /// Geofence enable settings written as five decimal fields in Index, Option, Action, Schedule,
    /// Forceconnection order.
    /// </summary>
    public struct SU1_Command_GFEN
    {
        public int Index;
        public int Option;
        public int Action;
        public int Schedule;
        public int Forceconnection;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Index.ToString() + ",";
            HexPDUStr += Option.ToString() + ",";
            HexPDUStr += Action.ToString() + ",";
            HexPDUStr += Schedule.ToString() + ",";
            HexPDUStr += Forceconnection.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_GFEN U1_Command_GFEN)
        {
            // All five fields must be equal; & evaluates every comparison.
            if ((U1_Command_GFEN.Index == Index) & (U1_Command_GFEN.Option == Option)
                & (U1_Command_GFEN.Action == Action)
                & (U1_Command_GFEN.Schedule == Schedule)
                & (U1_Command_GFEN.Forceconnection == Forceconnection))
                return true;
            else
                return false;
        }
    }
    /// <summary>
    /// A port number written in plain decimal; this type has no CompareTo.
    /// </summary>
    public struct SU1_Command_Port
    {
        public UInt64 Port;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Port.ToString();
            return HexPDUStr;
        }
    }


    /// <summary>
    /// Heartbeat settings written as "Period,SendGPS,AcquisitionTimeout"; this type has no
    /// CompareTo.
    /// </summary>
    public struct SU1_Command_HeartBeat
    {
        public int Period;
        public int SendGPS;
        public int AcquisitionTimeout;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Period.ToString() + ",";
            HexPDUStr += SendGPS.ToString() + ",";
            HexPDUStr += AcquisitionTimeout.ToString();
            return HexPDUStr;
        }
    }


    /// <summary>
    /// A host entry written as Index, FQDN, address text and Port, always four fields.
    /// </summary>
    public struct SU1_Command_Hosts
    {
        public int Index;
        public int FQDN;
        public System.Net.IPAddress IPAddress;
        public UInt16 Port;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Index.ToString() + ",";
            HexPDUStr += FQDN.ToString() + ",";
            // A null address still writes its comma, so the field count stays four, e.g. Index 1,
            // FQDN 0, Port 5000 gives "1,0,,5000".
            if (IPAddress != null)
                HexPDUStr += IPAddress.ToString() + ",";
            else
                HexPDUStr += ",";
            HexPDUStr += Port.ToString();
            return HexPDUStr;
        }
        /// <summary>
        /// A null IPAddress matches only another null one; addresses are compared by their text form.
        /// </summary>
        public bool CompareTo(SU1_Command_Hosts U1_Command_Hosts)
        {
            if ((U1_Command_Hosts.Index == Index) & (U1_Command_Hosts.FQDN == FQDN) & (Convert.ToString(U1_Command_Hosts.IPAddress).CompareTo(Convert.ToString(IPAddress)) == 0)
                & (U1_Command_Hosts.Port == Port))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Request parameters written as seven decimal fields. The date and time parts are bytes
    /// written without padding, e.g. Month 3 gives "3", not "03".
    /// </summary>
    public struct SU1_Command_Getpds
    {
        public int Option;
        public int Duration;
        public Byte Year;
        public Byte Month;
        public Byte Day;
        public Byte Hour;
        public Byte Minute;

        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Option.ToString() + ",";
            HexPDUStr += Duration.ToString() + ",";
            HexPDUStr += Year.ToString() + ",";
            HexPDUStr += Month.ToString() + ",";
            HexPDUStr += Day.ToString() + ",";
            HexPDUStr += Hour.ToString() + ",";
            HexPDUStr += Minute.ToString();

            return HexPDUStr;
        }
    }


    /// <summary>
    /// Report settings written as nine fields in declaration order, with IgnoreGPS last as 1 or 0.
    /// </summary>
    public struct SU1_Command_PDSR
    {
        public Byte Mode;
        public int MinimumTime;
        public int Distance;
        public Byte HeadingChange;
        public Byte Destination;
        public Byte Reserve;
        public int Delay;
        public int TimeMultiplier;
        public bool IgnoreGPS;

        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Mode.ToString() + ",";
            HexPDUStr += MinimumTime.ToString() + ",";
            HexPDUStr += Distance.ToString() + ",";
            HexPDUStr += HeadingChange.ToString() + ",";
            HexPDUStr += Destination.ToString() + ",";
            HexPDUStr += Reserve.ToString() + ",";
            HexPDUStr += Delay.ToString() + ",";
            HexPDUStr += TimeMultiplier.ToString() + ",";
            HexPDUStr += (IgnoreGPS ? "1" : "0");
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_PDSR U1_Command_PDSR)
        {
            // Every one of the nine fields must be equal; & evaluates them all.
            if ((U1_Command_PDSR.Mode == Mode) &
                (U1_Command_PDSR.MinimumTime == MinimumTime) &
                (U1_Command_PDSR.Distance == Distance) &
                (U1_Command_PDSR.HeadingChange == HeadingChange) &
                (U1_Command_PDSR.Destination == Destination) &
                (U1_Command_PDSR.Reserve == Reserve) &
                (U1_Command_PDSR.Delay == Delay) &
                (U1_Command_PDSR.TimeMultiplier == TimeMultiplier) &
                (U1_Command_PDSR.IgnoreGPS == IgnoreGPS))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// A schedule entry written as index, start time, duration and days, the last being the decimal
    /// value of one byte.
    /// </summary>
    public struct SU1_Command_SCHED
    {
        public int nIndex;
        public int nStartTime;
        public int nDuration;
        public Byte byteDays;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += nIndex.ToString() + ",";
            HexPDUStr += nStartTime.ToString() + ",";
            HexPDUStr += nDuration.ToString() + ",";
            HexPDUStr += byteDays.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_SCHED U1_Command_SCHED)
        {
            if ((U1_Command_SCHED.nIndex == nIndex) &
                (U1_Command_SCHED.nStartTime == nStartTime) &
                (U1_Command_SCHED.nDuration == nDuration) &
                (U1_Command_SCHED.byteDays == byteDays))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Power-management settings written as eight decimal fields; uLowTransD is the only one that
    /// can exceed 255.
    /// </summary>
    public struct SU1_Command_PWRM
    {
        public byte		byteIID;		//If 0, current device info will be updated. Otherwise specific modem id will be updated(downstream msg).
        public byte 	byteNoMotionD;
        public byte 	byteNoCommD;
        public byte 	byteLowWakeD;
        public byte 	byteLowOnD;
        public ushort 	uLowTransD;
        public byte 	byteVLowWakeD;
        public byte 	byteVLowOnD;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += byteIID.ToString() + ",";
            HexPDUStr += byteNoMotionD.ToString() + ",";
            HexPDUStr += byteNoCommD.ToString() + ",";
            HexPDUStr += byteLowWakeD.ToString() + ",";
            HexPDUStr += byteLowOnD.ToString() + ",";
            HexPDUStr += uLowTransD.ToString() + ",";
            HexPDUStr += byteVLowWakeD.ToString() + ",";
            HexPDUStr += byteVLowOnD.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_PWRM U1_Command_PWRM)
        {
            if ((U1_Command_PWRM.byteIID == byteIID) &
                (U1_Command_PWRM.byteNoMotionD == byteNoMotionD) &
                (U1_Command_PWRM.byteNoCommD == byteNoCommD) &
                (U1_Command_PWRM.byteLowWakeD == byteLowWakeD) &
                (U1_Command_PWRM.byteLowOnD == byteLowOnD) &
                (U1_Command_PWRM.uLowTransD == uLowTransD) &
                (U1_Command_PWRM.byteVLowWakeD == byteVLowWakeD) &
                (U1_Command_PWRM.byteVLowOnD == byteVLowOnD))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// One OBD mode byte written as its decimal value and compared for equality.
    /// </summary>
    public struct SU1_Command_OBDMODE
    {
        public Byte byteMode;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += byteMode.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_OBDMODE U1_Command_OBDMODE)
        {
            if (U1_Command_OBDMODE.byteMode == byteMode)
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Writes group, enable flag, interval and data-collect byte, e.g. group 2, enabled, interval
    /// 60 and collect 1 give "2,1,60,1".
    /// </summary>
    public struct SU1_Command_OBDRPT
    {
        public Byte byteGroup;
        public bool boolEnable;
        public UInt16 uInterval;
        public Byte byteDataCollect;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += byteGroup.ToString() + ",";
            string strEn = boolEnable ? "1" : "0";
            HexPDUStr += strEn + ",";
            HexPDUStr += uInterval.ToString() + ",";
            HexPDUStr += byteDataCollect.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_OBDRPT U1_Command_OBDRPT)
        {
            if ((U1_Command_OBDRPT.byteGroup == byteGroup) &
                (U1_Command_OBDRPT.boolEnable == boolEnable) &
                (U1_Command_OBDRPT.uInterval == uInterval) &
                (U1_Command_OBDRPT.byteDataCollect == byteDataCollect))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Option and Priority written as "Option,Priority" and matched on both.
    /// </summary>
    public struct SU1_Command_GPRSEN
    {
        public int	Option;
        public int Priority;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Option.ToString() + ",";
            HexPDUStr += Priority.ToString();
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_GPRSEN U1_Command_GPRSEN)
        {
            if ((U1_Command_GPRSEN.Option == Option) &
                (U1_Command_GPRSEN.Priority == Priority))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// Writes "debounce,status", e.g. 10 and true give "10,1". The byte can hold up to 255, and
    /// nothing here limits it to the stated 0-127.
    /// </summary>
    public struct SU1_Command_IGN
    {
        public byte		byteDebounceTime;	//Debounce Time(seconds, 0 to 127) Range:0-127
        public bool		boolStatus;     	//Auto Haul status 0=Disable: 1=Enable(optional) Range:0,1
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += byteDebounceTime.ToString() + ",";
            string strStatus = boolStatus ? "1" : "0";
            HexPDUStr += strStatus;
            return HexPDUStr;
        }
        public bool CompareTo(SU1_Command_IGN U1_Command_IGN)
        {
            if ((U1_Command_IGN.byteDebounceTime == byteDebounceTime) &
                (U1_Command_IGN.boolStatus == boolStatus))
                return true;
            else
                return false;
        }
    }


    /// <summary>
    /// boolOption comes first as 1 or 0, followed by the three byte settings in declaration order.
    /// </summary>
    public struct SU1_Command_IGNEN
    {
        public bool		boolOption;	        //Range:0,1
        public byte		byteAction;	        //Range:0,1,2,3
        public byte		byteSchedule;	    //Range:0,1
        public byte		byteForceConnection;//Range:0,1
        public string DataToString()
        {
            string HexPDUStr = "";
            string strOption = boolOption ? "1" : "0";
            HexPDUStr += strOption + ",";
            HexPDUStr += byteAction.ToString() + ",";
            HexPDUStr += byteSchedule.ToString() + ",";
            HexPDUStr += byteForceConnection.ToString();
            return HexPDUStr;           
        }
        public bool CompareTo(SU1_Command_IGNEN U1_Command_IGNEN)
        {
            if ((U1_Command_IGNEN.boolOption == boolOption) &
                (U1_Command_IGNEN.byteAction == byteAction) &
                (U1_Command_IGNEN.byteSchedule == byteSchedule) &
                (U1_Command_IGNEN.byteForceConnection == byteForceConnection))
                return true;
            else
                return false;            
        }
    }

    /// <summary>
    /// Geofence alert settings written as ten fields. Both coordinate pairs and both radii are
    /// always written, whatever Type holds.
    /// </summary>
    public struct SU1_Command_GeoFenceAlert
    {
        public int Index;
        public int Type;
        public float Latitude1;
        public float Longitude1;
        public int Entry_Radius;
        public int Exit_Radius;
        public float Latitude2;
        public float Longitude2;
        public int MinMovement;
        public int Delay;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Index.ToString() + ",";
            HexPDUStr += Type.ToString() + ",";
            HexPDUStr += Latitude1.ToString() + ",";
            HexPDUStr += Longitude1.ToString() + ",";
            HexPDUStr += Entry_Radius.ToString() + ",";
            HexPDUStr += Exit_Radius.ToString() + ",";
            HexPDUStr += Latitude2.ToString() + ",";
            HexPDUStr += Longitude2.ToString() + ",";
            HexPDUStr += MinMovement.ToString() + ",";
            HexPDUStr += Delay.ToString();
            return HexPDUStr;
        }
    }


    /// <summary>
    /// Same five-field layout as SU1_Command_GFEN, without a CompareTo.
    /// </summary>
    public struct SU1_Command_GeoFenceAlertEnable
    {
        public int Index;
        public int Option;
        public int Action;
        public int Schedule;
        public int Forceconnection;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Index.ToString() + ",";
            HexPDUStr += Option.ToString() + ",";
            HexPDUStr += Action.ToString() + ",";
            HexPDUStr += Schedule.ToString() + ",";
            HexPDUStr += Forceconnection.ToString();
            return HexPDUStr;
        }
    }
    /// <summary>
    /// A camera request written as camera id, mode, image size and package number.
    /// </summary>
    public struct SU1_Command_GetCAM
    {
        public byte CameraID;
        public byte mode;
        public byte ImageSize;
        public byte PackageNum;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += CameraID.ToString() + ",";
            HexPDUStr += mode.ToString() + ",";
            HexPDUStr += ImageSize.ToString() + ",";
            HexPDUStr += PackageNum.ToString();
            return HexPDUStr;
        }
    }
    public struct SU1_Command_Fuel
    {
        public int Time;
        public bool Enable;
        public string DataToString()
        {
            string HexPDUStr = "";
            HexPDUStr += Time.ToString() + ",";
            // bool.ToString gives True or False here, and the text ends with a comma, e.g. Time 30
            // and Enable true give "30,True,".
            HexPDUStr += Enable.ToString() + ",";
            return HexPDUStr;
        }
    }
}
