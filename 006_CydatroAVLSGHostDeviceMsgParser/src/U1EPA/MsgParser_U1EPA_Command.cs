/*
 * Holds the parameters of U1EPA device commands, position-command payloads and extended
 * position-message fields, and turns each of them into comma-separated text through its
 * DataToString. Fields are written in a fixed order, enums as their ordinals and most flags as "1"
 * or "0". Many command types also have a CompareTo that returns true when another instance carries
 * the same settings; a few of these use wildcards or a tolerance instead of exact equality. The
 * types share no state, and the one class, the geofence, hands per-vertex formatting and matching
 * to the vertex struct.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    using System;
    using Cydatro.AVLS.GHost.Utility.ByteStr;

    /// <summary>
    /// Format choice for a command, written as the enum ordinal, so ASCII gives "0" and BINARY
    /// gives "1".
    /// </summary>
    public struct SU1EPA_Command_FormatType
    {
        /// <summary>
        /// DataToString writes the ordinal, so reordering or inserting members here changes the
        /// text produced for existing values.
        /// </summary>
        public enum EFormatType { ASCII, BINARY};
        public EFormatType FormatType;

        public string DataToString()
        {
            string Data = "";
            
            //Configuration Data Paramters Conversion from int to string
            Data = Data + (int)FormatType;

            return Data;
        }

        /// <summary>
        /// Despite its name this returns a bool meaning "same setting", not an ordering integer;
        /// the same holds for every CompareTo in this file.
        /// </summary>
        public bool CompareTo(SU1EPA_Command_FormatType U1EPA_Command_FormatType)
        {
            if (U1EPA_Command_FormatType.FormatType == FormatType)
                return true;
            return false;
        }
    }

    #region struct SU1EPA_Command_ModemID

    /// <summary>
    /// Modem identifier written as plain decimal with no padding or separators, so 12345 becomes
    /// "12345".
    /// </summary>
    public struct SU1EPA_Command_ModemID
    {
        public ulong ModemID;

        public string DataToString()
        {
            string Data = "";
            
            //Configuration Data Paramters Conversion from ulong to string
            Data = Data + ModemID;

            return Data;
        }

        public bool CompareTo(SU1EPA_Command_ModemID U1EPA_Command_ModemID)
        {
            if (U1EPA_Command_ModemID.ModemID == ModemID)
                return true;
            return false;
        }
    }
    #endregion

    /// <summary>
    /// Transport choice written as its ordinal: UDP gives "0" and TCP gives "1", so the member
    /// order must not change.
    /// </summary>
    public struct SU1EPA_Command_IPType
    {
        public enum EIPType { UDP, TCP };
        public EIPType IPType;

        public string DataToString()
        {
            string Data = "";
            
            //Configuration Data Paramters Conversion from int to string
            Data = Data + (int)IPType;

            return Data;
        }

		public bool CompareTo(SU1EPA_Command_IPType U1EPA_Command_IPType)
		{
			if (U1EPA_Command_IPType.IPType == IPType)
				return true;
			return false;
		}
    }


    #region struct SU1EPA_Command_SMSDST
    /// <summary>
    /// Destination address copied into the text unchanged; a null Address gives an empty string
    /// because string concatenation treats null as empty.
    /// </summary>
    public struct SU1EPA_Command_SMSDST
    {
        public string Address;

        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from string to string
            Data = Data + Address;
            return Data;
        }

        public bool CompareTo(SU1EPA_Command_SMSDST U1EPA_Command_SMSDST)
        {
			// The call is made on the argument's Address, so a null there throws, while a null
			// Address on this instance against a non-null argument simply yields false; the
			// comparison is culture-sensitive string ordering tested for zero.
			if (U1EPA_Command_SMSDST.Address.CompareTo(Address)==0)
                return true;
            return false;
        }
    }
    #endregion

    #region struct SU1EPA_Command_APN

    /// <summary>
    /// Network access settings written as "APN,UserName,password"; an APN of "internet" with empty
    /// user name and password gives "internet,,".
    /// </summary>
    public struct SU1EPA_Command_APN
    {
		public string APN;

		public string UserName;

		public string password;

        public string DataToString()
        {
            string Data = "";
            Data = Data + APN + ",";

            Data = Data + UserName + ",";

            Data = Data + password;

            return Data;
        }

        /// <summary>
        /// The literal text "NULL" in any field of the argument acts as a wildcard that matches
        /// whatever this instance holds; the wildcard works only from the argument side.
        /// </summary>
        public bool CompareTo(SU1EPA_Command_APN U1EPA_Command_APN)
        {
            try
            {
				// The single & makes all three checks run even after one fails, and any exception
				// from a null field is caught below and reported as a mismatch instead of being
				// raised.
				if ((U1EPA_Command_APN.APN.CompareTo(APN) == 0 || U1EPA_Command_APN.APN == "NULL") &
					(U1EPA_Command_APN.UserName.CompareTo(UserName) == 0 || U1EPA_Command_APN.UserName == "NULL") &
					(U1EPA_Command_APN.password.CompareTo(password) == 0 || U1EPA_Command_APN.password == "NULL"))
                    return true;
                return false;
            }
            catch
            {
                return false;
            }
        }
    }
    #endregion

	/// <summary>
	/// Diagnostic trouble code setting written as "DTC,TroubleCode".
	/// </summary>
	public struct SU1EPA_Command_OBDGDTC
	{
		public string DTC;

		public string TroubleCode;

		public string DataToString()
		{
			string Data = "";
			Data = Data + DTC + ",";

			Data = Data + TroubleCode;


			return Data;
		}

		public bool CompareTo(SU1EPA_Command_OBDGDTC U1EPA_Command_OBDGDTC)
		{
			// Both strings must match exactly; there is no wildcard or try block here, so a null
			// field in the argument throws.
			if (U1EPA_Command_OBDGDTC.DTC.CompareTo(DTC) == 0 && U1EPA_Command_OBDGDTC.TroubleCode.CompareTo(TroubleCode) == 0)
				return true;
			return false;
		}
	}

    #region struct SU1EPA_Command_Netcfg
    /// <summary>
    /// Network settings written as three numbers: roaming ordinal, auto-switch ordinal and
    /// ReduceSMS. SMS roaming with Auto switching and ReduceSMS 5 gives "1,1,5".
    /// </summary>
    public struct SU1EPA_Command_Netcfg
    {
        public enum ERoamingAllowed { ALL, SMS, GPRS, None };
        public ERoamingAllowed RoamingAllowed;

        public enum EAutoSwitch { Disable, Auto };
        public EAutoSwitch AutoSwitch;

        /// <summary>
        /// Written as its decimal value through an int cast, so 255 stays "255".
        /// </summary>
        public byte ReduceSMS;

        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + (int)RoamingAllowed + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + (int)AutoSwitch + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + (int)ReduceSMS;

            return Data;
        }

        public bool CompareTo(SU1EPA_Command_Netcfg U1EPA_Command_Netcfg)
        {
            if (U1EPA_Command_Netcfg.RoamingAllowed == RoamingAllowed &&
                U1EPA_Command_Netcfg.AutoSwitch == AutoSwitch &&
                U1EPA_Command_Netcfg.ReduceSMS == ReduceSMS)
                return true;
            return false;
        }
    }
    #endregion
   


    /// <summary>
    /// Geofence definition, the only reference type here, so copies share one instance and one
    /// vertex array. The fields written after MinMovement depend on Type.
    /// </summary>
    public class SU1EPA_Command_GF
    {
        public int Index;

        public int Prefix;

        public int Type;

        public int Delay;

        public int MinMovement;

        public int Entry_Radius;

        public int Exit_Radius;

        public int VerticeCount;

        public SU1EPA_Command_GF_Vertices[] GF_Vertices;

        /// <summary>
        /// Writes Index, Prefix, Type, Delay and MinMovement, then either both radii when Type is 1
        /// or VerticeCount otherwise. Index 2, Prefix 0, Type 1, Delay 10, MinMovement 5, radii 100
        /// and 120 give "2,0,1,10,5,100,120". With WithVertices set, each vertex's own text follows
        /// after a comma.
        /// </summary>
        public string DataToString(bool WithVertices)
        {
            string Data = "";
            Data = Data + Index + ",";

            Data = Data + Prefix + ",";

            Data = Data + Type + ",";

            Data = Data + Delay + ",";

            Data = Data + MinMovement + ",";

            // Type 1 uses the radii and drops VerticeCount, while any other Type does the reverse,
            // so the field count of the text depends on Type.
            if (Type == 1)
            {
                Data = Data + Entry_Radius + ",";

                Data = Data + Exit_Radius;
            }
            else
            {
                Data = Data + VerticeCount;
            }

            if (WithVertices)
            {
                // A null vertex array just adds nothing, even when WithVertices is true.
                if (GF_Vertices != null)
                {
                    foreach (SU1EPA_Command_GF_Vertices GF_V in GF_Vertices)
                    {
                        Data = Data + ",";
                        Data = Data + GF_V.DataToString();
                    }
                }
            }

            return Data;
        }

        /// <summary>
        /// Matches the five common fields exactly, then only the fields that Type selects, so a
        /// radius difference is ignored when Type is not 1. This instance's Type picks the branch,
        /// which is safe because Type was already found equal.
        /// </summary>
        public bool CompareTo(SU1EPA_Command_GF U1EPA_Command_GF)
        {
            if (U1EPA_Command_GF.Index == Index &&
                U1EPA_Command_GF.Prefix == Prefix &&
                U1EPA_Command_GF.Type == Type &&
                U1EPA_Command_GF.Delay == Delay &&
                U1EPA_Command_GF.MinMovement == MinMovement)
            {
                if (Type == 1)
                {
                    if (U1EPA_Command_GF.Entry_Radius != Entry_Radius || U1EPA_Command_GF.Exit_Radius != Exit_Radius)
                        return false;
                }
                else
                {
                    if (U1EPA_Command_GF.VerticeCount != VerticeCount)
                        return false;
                }

                // Vertices are checked pairwise by position, so the same points in a different
                // order do not match; each pair uses the vertex tolerance below.
                if (GF_Vertices.Length == U1EPA_Command_GF.GF_Vertices.Length)
                {
                    for (int i = 0; i < GF_Vertices.Length; i++)
                    {
                        if (!GF_Vertices[i].CompareTo(U1EPA_Command_GF.GF_Vertices[i]))
                            return false;
                    }
                }

                return true;
            }
            return false;
        }
    }



    /// <summary>
    /// One geofence point written as "Index[,No],Latitude,Longitude".
    /// </summary>
    public struct SU1EPA_Command_GF_Vertices
    {
        public int Index;

        public int No;

        public float Latitude;

        public float Longitude;

        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + Index + ",";

            // No appears only when positive, so Index 1, No 0 at 25.5 and 121.25 gives
            // "1,25.5,121.25", while No 3 gives "1,3,25.5,121.25".
            if (No > 0)
            {
                //Configuration Data Paramters Conversion from int to string
                Data = Data + No + ",";

            }

            Data = Data + Latitude + ",";

            Data = Data + Longitude;

            return Data;
        }

        /// <summary>
        /// Index must match exactly, and No is checked only when this instance's No is positive;
        /// coordinates then match within a tolerance rather than by float equality.
        /// </summary>
        public bool CompareTo(SU1EPA_Command_GF_Vertices U1EPA_Command_GF_Vertices)
        {
            if (U1EPA_Command_GF_Vertices.Index == Index)
            {
                if (No > 0)
                {
                    if (U1EPA_Command_GF_Vertices.No != No)
                        return false;
                }

                // Scaling by 10000 and truncating to int puts each coordinate on a 0.0001 grid.
                // 25.0 becomes 250000 and 25.00015 becomes about 250001, a difference of 1, which
                // still counts as a match. A difference of 2 or more in either axis fails.
                int lat1 = System.Math.Abs((int)(U1EPA_Command_GF_Vertices.Latitude * 10000));
                int lng1 = System.Math.Abs((int)(U1EPA_Command_GF_Vertices.Longitude * 10000));
                int lat2 = System.Math.Abs((int)(Latitude * 10000));
                int lng2 = System.Math.Abs((int)(Longitude * 10000));
                int ilatdif = lat1 - lat2;
                int ilngdif = lng1 - lng2;
                if (System.Math.Abs(ilatdif) <=1 && System.Math.Abs(ilatdif) <=1 && System.Math.Abs(ilngdif) <=1 && System.Math.Abs(ilngdif) <=1)
                    return true;
            }
            return false;
        }
    }



    /// <summary>
    /// Geofence enable settings written as five integers in declared order and matched only when
    /// all five are equal.
    /// </summary>
    public struct SU1EPA_Command_GFEN
    {
        public int Index;

        public int Option;

        public int Action;

        public int Schedule;

        public int Forceconnection;

        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + Index + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + Option + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + Action + ",";

            Data = Data + Schedule + ",";

            Data = Data + Forceconnection;

            return Data;
        }

        public bool CompareTo(SU1EPA_Command_GFEN U1EPA_Command_GFEN)
        {
            if (U1EPA_Command_GFEN.Index == Index &&
                U1EPA_Command_GFEN.Option == Option &&
                U1EPA_Command_GFEN.Action == Action &&
                U1EPA_Command_GFEN.Schedule == Schedule &&
                U1EPA_Command_GFEN.Forceconnection == Forceconnection)
                return true;
            return false;
        }
    }





    #region struct SU1EPA_Command_Port

    /// <summary>
    /// Port number written as plain decimal.
    /// </summary>
    public struct SU1EPA_Command_Port
    {
        public ulong Port;

        public string DataToString()
        {
            string Data = "";
            
            //Configuration Data Paramters Conversion from ulong to string
            Data = Data + Port;

            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_Command_HeartBeat

    /// <summary>
    /// Heartbeat settings written as "Period,SendGPS,AcquisitionTimeout", with no CompareTo.
    /// </summary>
    public struct SU1EPA_Command_HeartBeat
    {
        public int Period;

        public int SendGPS;

		public int AcquisitionTimeout;

        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + Period + ",";


			//Configuration Data Paramters Conversion from int to string
			Data = Data + SendGPS + ",";

			Data = Data + AcquisitionTimeout;

            return Data;
        }
    }
    #endregion

	/// <summary>
	/// Host entry written as "Index,FQDN,IPAddress,Port".
	/// </summary>
	public struct SU1EPA_Command_Hosts
	{
		public int Index;

		public int FQDN;

		public System.Net.IPAddress IPAddress;

		public ushort Port;

		public string DataToString()
		{
			string Data = "";
			//Configuration Data Paramters Conversion from int to string
			Data = Data + Index + ",";
			//Configuration Data Paramters Conversion from int to string
			Data = Data + FQDN + ",";

			// A null address still leaves its field empty between commas, so field positions stay
			// fixed: Index 1, FQDN 0, no address and port 8080 give "1,0,,8080".
			if (IPAddress != null)
				Data = Data + IPAddress + ",";
			else
				Data = Data+",";
			Data = Data + Port;


			return Data;
		}

		/// <summary>
		/// A null IPAddress matches only another null one; addresses are compared by their text form.
		/// </summary>
		public bool CompareTo(SU1EPA_Command_Hosts U1EPA_Command_Hosts)
		{
			// Convert.ToString turns a null address into an empty string, so this comparison does
			// not throw on null addresses.
			if (U1EPA_Command_Hosts.Index == Index &&
				U1EPA_Command_Hosts.FQDN == FQDN &&
				Convert.ToString(U1EPA_Command_Hosts.IPAddress).CompareTo(Convert.ToString(IPAddress)) == 0 &&
				U1EPA_Command_Hosts.Port == Port)
				return true;
			return false;
		}
	}

	/// <summary>
	/// Request parameters written as "Option,Duration,Year,Month,Day,Hour,Minute". The byte date
	/// and time parts are written with no zero padding, so month 3 gives "3".
	/// </summary>
	public struct SU1EPA_Command_Getpds
	{
		public int Option;

		public int Duration;

		public byte Year;

		public byte Month;

		public byte Day;

		public byte Hour;

		public byte Minute;

		public string DataToString()
		{
			string Data = "";
			//Configuration Data Paramters Conversion from int to string
			Data = Data + Option + ",";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + Duration + ",";


            //Configuration Data Paramters Conversion from byte to string
            Data = Data + Year + ",";

            Data = Data +Month + ",";

            Data = Data + Day + ",";

            Data = Data + Hour + ",";

            Data = Data + Minute;

			return Data;
		}
	}


    #region struct SU1EPA_Command_PDSR

    /// <summary>
    /// Reporting parameters written as nine fields, the last being IgnoreGPS as "1" or "0". Keeping
    /// this order matters because the text carries no field names.
    /// </summary>
    public struct SU1EPA_Command_PDSR
    {
        public byte Mode;

        public int MinimumTime;

        public int Distance;

        public byte HeadingChange;

        public byte Destination;

        public byte Reserve;

		public int Delay;

        public int TimeMultiplier;

        public bool IgnoreGPS;

        public string DataToString()
        {
            string Data = "";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + Mode + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + MinimumTime + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + Distance + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + HeadingChange + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + Destination + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + Reserve + ",";

			//Configuration Data Paramters Conversion from int to string
			Data = Data + Delay + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + TimeMultiplier + ",";

            // The bool is written as "1" or "0" and not as "True" or "False".
            Data = Data + (IgnoreGPS ? "1" : "0");

            return Data;
        }

        /// <summary>
        /// Matches only when all nine fields are equal, Reserve included.
        /// </summary>
        public bool CompareTo(SU1EPA_Command_PDSR U1EPA_Command_PDSR)
        {
            if (U1EPA_Command_PDSR.Mode == Mode &&
                U1EPA_Command_PDSR.MinimumTime == MinimumTime &&
                U1EPA_Command_PDSR.Distance == Distance &&
                U1EPA_Command_PDSR.HeadingChange == HeadingChange &&
                U1EPA_Command_PDSR.Destination == Destination &&
                U1EPA_Command_PDSR.Reserve == Reserve &&
				U1EPA_Command_PDSR.Delay == Delay &&
                U1EPA_Command_PDSR.TimeMultiplier == TimeMultiplier &&
                U1EPA_Command_PDSR.IgnoreGPS == IgnoreGPS)
            {
                return true;
            }
            return false;
        }
    }
    #endregion

    #region struct SU1EPA_Command_SCHED

    /// <summary>
    /// Schedule entry written as "nIndex,nStartTime,nDuration,byteDays" and matched on all four
    /// fields.
    /// </summary>
    public struct SU1EPA_Command_SCHED
    {
        public int nIndex;

        public int nStartTime;

        public int nDuration;

        public byte byteDays;

        public string DataToString()
        {
            string Data = "";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + nIndex + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + nStartTime + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + nDuration + ",";
            
            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteDays;


            return Data;
        }

        public bool CompareTo(SU1EPA_Command_SCHED U1EPA_Command_SCHED)
        {
            if (U1EPA_Command_SCHED.nIndex == nIndex &&
                U1EPA_Command_SCHED.nStartTime == nStartTime &&
                U1EPA_Command_SCHED.nDuration == nDuration &&
				U1EPA_Command_SCHED.byteDays == byteDays)
            {
                return true;
            }
            return false;
        }

    }
    #endregion

    #region struct SU1EPA_Command_PWRM

    /// <summary>
    /// Power settings written as eight decimal fields in declared order. uLowTransD is the only
    /// ushort, so it alone can exceed 255.
    /// </summary>
    public struct SU1EPA_Command_PWRM
    {
		public byte byteIID;

        public byte byteNoMotionD;

        public byte byteNoCommD;

        public byte byteLowWakeD;

        public byte byteLowOnD;

		public ushort uLowTransD;

        public byte byteVLowWakeD;

        public byte byteVLowOnD;


        public string DataToString()
        {
            string Data = "";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteIID + ",";

			//Configuration Data Paramters Conversion from byte to string
			Data = Data + byteNoMotionD + ",";

			//Configuration Data Paramters Conversion from byte to string
			Data = Data + byteNoCommD + ",";

			//Configuration Data Paramters Conversion from byte to string
			Data = Data + byteLowWakeD + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteLowOnD + ",";

			//Configuration Data Paramters Conversion from ushort to string
			Data = Data + uLowTransD + ",";

			//Configuration Data Paramters Conversion from byte to string
			Data = Data + byteVLowWakeD + ",";

			//Configuration Data Paramters Conversion from byte to string
			Data = Data + byteVLowOnD;


            return Data;
        }

        public bool CompareTo(SU1EPA_Command_PWRM U1EPA_Command_PWRM)
        {
            if (U1EPA_Command_PWRM.byteIID == byteIID &&
                U1EPA_Command_PWRM.byteNoMotionD == byteNoMotionD &&
                U1EPA_Command_PWRM.byteNoCommD == byteNoCommD &&
                U1EPA_Command_PWRM.byteLowWakeD == byteLowWakeD &&
                U1EPA_Command_PWRM.byteLowOnD == byteLowOnD &&
				U1EPA_Command_PWRM.uLowTransD == uLowTransD &&
                U1EPA_Command_PWRM.byteVLowWakeD == byteVLowWakeD &&
                U1EPA_Command_PWRM.byteVLowOnD == byteVLowOnD)
            {
                return true;
            }
            return false;
        }

    }
    #endregion

    #region struct SU1EPA_Command_OBDMODE

    /// <summary>
    /// Single OBD mode byte, written as decimal and matched by equality.
    /// </summary>
    public struct SU1EPA_Command_OBDMODE
    {
        public byte byteMode;

        public string DataToString()
        {
            string Data = "";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteMode;

            return Data;
        }

        public bool CompareTo(SU1EPA_Command_OBDMODE U1EPA_Command_OBDMODE)
        {
            if (U1EPA_Command_OBDMODE.byteMode == byteMode)
            {
                return true;
            }
            return false;
        }
    }
    #endregion

    #region struct SU1EPA_Command_OBDRPT

    /// <summary>
    /// OBD report settings written as "Group,Enable,Interval,DataCollect", with Enable as "1" or
    /// "0". Group 2, enabled, interval 60 and DataCollect 1 give "2,1,60,1".
    /// </summary>
    public struct SU1EPA_Command_OBDRPT
    {
        public byte byteGroup;

        public bool boolEnable;

        public ushort uInterval;

        public byte byteDataCollect;
	

        public string DataToString()
        {
            string Data = "";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteGroup + ",";

            //Configuration Data Paramters Conversion from bool to string
            string strEnable = (true == boolEnable) ? "1" : "0";
            Data = Data + strEnable + ",";

            //Configuration Data Paramters Conversion from ushort to string
            Data = Data + uInterval + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteDataCollect;

            return Data;
        }

        public bool CompareTo(SU1EPA_Command_OBDRPT U1EPA_Command_OBDRPT)
        {
            if (U1EPA_Command_OBDRPT.byteGroup == byteGroup &&
                U1EPA_Command_OBDRPT.boolEnable == boolEnable &&
                U1EPA_Command_OBDRPT.uInterval == uInterval &&
                U1EPA_Command_OBDRPT.byteDataCollect == byteDataCollect)
            {
                return true;
            }
            return false;
        }
    }
    #endregion

    #region struct SU1EPA_Command_GPRSEN

    /// <summary>
    /// Two integers written as "Option,Priority" and matched on both.
    /// </summary>
    public struct SU1EPA_Command_GPRSEN
    {
        public int Option;

        public int Priority;

        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + Option + ",";

			//Configuration Data Paramters Conversion from int to string
			Data = Data + Priority;

            return Data;
        }

        public bool CompareTo(SU1EPA_Command_GPRSEN U1EPA_Command_GPRSEN)
        {
            if (U1EPA_Command_GPRSEN.Option == Option &&
                U1EPA_Command_GPRSEN.Priority == Priority)
                return true;
            return false;
        }
    }
    #endregion

    #region struct SU1EPA_Command_IGN

    /// <summary>
    /// Written as "DebounceTime,Status" with Status as "1" or "0"; debounce 3 with status on gives
    /// "3,1".
    /// </summary>
    public struct SU1EPA_Command_IGN
    {
        public byte byteDebounceTime;

        public bool boolStatus;


        public string DataToString()
        {
            string Data = "";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteDebounceTime + ",";

            //Configuration Data Paramters Conversion from bool to string
            string strStatus = (true == boolStatus) ? "1" : "0";
            Data = Data + strStatus;


            return Data;
        }

        public bool CompareTo(SU1EPA_Command_IGN U1EPA_Command_IGN)
        {
            if (U1EPA_Command_IGN.byteDebounceTime == byteDebounceTime &&
                U1EPA_Command_IGN.boolStatus == boolStatus)
            {
                return true;
            }
            return false;
        }
    }
    #endregion

    #region struct SU1EPA_Command_IGNEN

    /// <summary>
    /// Written as "Option,Action,Schedule,ForceConnection" with Option as "1" or "0" and the rest
    /// as decimal bytes; all four must match in CompareTo.
    /// </summary>
    public struct SU1EPA_Command_IGNEN
    {
        public bool boolOption;

        public byte byteAction;

        public byte byteSchedule;

        public byte byteForceConnection;

      

        public string DataToString()
        {
            string Data = "";

            //Configuration Data Paramters Conversion from bool to string
            string strOption = (true == boolOption) ? "1" : "0";
            Data = Data + strOption + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteAction + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteSchedule + ",";

            //Configuration Data Paramters Conversion from byte to string
            Data = Data + byteForceConnection;

   

            return Data;
        }

        public bool CompareTo(SU1EPA_Command_IGNEN U1EPA_Command_IGNEN)
        {
            if (U1EPA_Command_IGNEN.boolOption == boolOption &&
                U1EPA_Command_IGNEN.byteAction == byteAction &&
                U1EPA_Command_IGNEN.byteSchedule == byteSchedule &&
                U1EPA_Command_IGNEN.byteForceConnection == byteForceConnection)
            {
                return true;
            }
            return false;
        }
    }
    #endregion

    #region struct SU1EPA_Command_GeoFenceAlert
    /// <summary>
    /// Alert geofence description. DataToString writes all ten fields whatever Type is, so the
    /// radius and second-corner fields always take up their slots.
    /// </summary>
    public struct SU1EPA_Command_GeoFenceAlert
    {
        public int Index;

        public int Type;
        //Center
        public float Latitude1;

        public float Longitude1;

        // Circle
        public int Entry_Radius;

        public int Exit_Radius;

        //Rectangle
        public float Latitude2;

        public float Longitude2;


        public int MinMovement;
   
        public int Delay;

        /// <summary>
        /// Order is Index, Type, Latitude1, Longitude1, Entry_Radius, Exit_Radius, Latitude2,
        /// Longitude2, MinMovement, Delay. Zeroed unused fields appear as "0".
        /// </summary>
        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + Index + ",";
            Data = Data + Type + ",";


            Data = Data + Latitude1 + ",";
            Data = Data + Longitude1 + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + Entry_Radius + ",";

            Data = Data + Exit_Radius + ",";


            Data = Data + Latitude2 + ",";
            Data = Data + Longitude2 + ",";

            Data = Data + MinMovement + ",";
            Data = Data + Delay;

            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_Command_GeoFenceAlertEnable
    /// <summary>
    /// Alert enable settings written as five integers:
    /// "Index,Option,Action,Schedule,Forceconnection".
    /// </summary>
    public struct SU1EPA_Command_GeoFenceAlertEnable
    {
        public int Index;

        public int Option;

        //Action
        public int Action;

        //Schedule
        public int Schedule;

        //ForceConnection
        public int Forceconnection;

        public string DataToString()
        {
            string Data = "";
            //Configuration Data Paramters Conversion from int to string
            Data = Data + Index + ",";
            Data = Data + Option + ",";
            Data = Data + Action + ",";
            Data = Data + Schedule + ",";

            //Configuration Data Paramters Conversion from int to string
            Data = Data + Forceconnection;

            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_Command_GetCAM

    /// <summary>
    /// Camera request written as "CameraID,mode,ImageSize,PackageNum" in decimal.
    /// </summary>
    public struct SU1EPA_Command_GetCAM
    {
        public byte CameraID;

        public byte mode;

        public byte ImageSize;

        public byte PackageNum;

    
        public string DataToString()
        {
            string Data = "";
         
            //Configuration Data Paramters Conversion from byte to string
            Data = Data + CameraID + ",";

            Data = Data + mode + ",";
 
            Data = Data + ImageSize + ",";

            Data = Data + PackageNum;

            return Data;
        }
    }

    #endregion

    #region struct SU1EPA_Command_Fuel

    public struct SU1EPA_Command_Fuel
    {
        public int Time;

        public bool Enable;

        /// <summary>
        /// Enable is written through bool's own text form and the result ends with a comma, so Time
        /// 30 with Enable true gives "30,True,".
        /// </summary>
        public string DataToString()
        {
            string Data = "";
            Data = Data + Time + ",";
            Data = Data + Enable + ",";
            return Data;
        }
    }
    #endregion


    #region struct SU1EPA_PosCommand_CCD

    /// <summary>
    /// One image package received from a camera. The text form carries the raw bytes as Base64.
    /// </summary>
    public struct SU1EPA_PosCommand_CCD
    {
        /// <summary>
        /// Camera Number
        /// </summary>
        public byte CameraID;

        /// <summary>
        /// A total number of bytes in an image
        /// </summary>
        public ushort TotalDataLength;

        /// <summary>
        /// Package Number
        /// </summary>
        public ushort PackageNumber;

        /// <summary>
        /// The length of data in the package
        /// </summary>
        public ushort PackageDataLength;

        /// <summary>
        /// Image data(Base64)
        /// </summary>
        public byte[] CameraData;

        /// <summary>
        /// Check Data
        /// </summary>
        public byte CheckSum;

        public string DataToString()
        {
            string Data = "";
            Data = Data + CameraID + ",";
            Data = Data + TotalDataLength + ",";
            Data = Data + PackageNumber + ",";
            Data = Data + PackageDataLength + ",";
            // Convert.ToBase64String throws ArgumentNullException when CameraData is null, so the
            // array must be set before formatting; bytes 1, 2, 3 become "AQID".
            Data = Data + System.Convert.ToBase64String(CameraData) + ",";

            Data = Data +CheckSum;
          
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_PosCommand_CCDOutput

    /// <summary>
    /// Holds a camera number and assembled image bytes. Only CameraID appears in the text; Image is
    /// never written.
    /// </summary>
    public struct SU1EPA_PosCommand_CCDOutput
    {
        /// <summary>
        /// Camera Number
        /// </summary>
        public byte CameraID;

        /// <summary>
        /// Image data
        /// </summary>
        public byte[] Image;

        public string DataToString()
        {
            string Data = "";
            Data = Data + CameraID;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_PosCommand_Heartbeat

    /// <summary>
    /// Device clock reading written as "Hour,Minute,Seconds,Year,Month,Day", time first, each a
    /// plain byte with no padding.
    /// </summary>
    public struct SU1EPA_PosCommand_Heartbeat
    {
        /// <summary>
        /// RTCHour
        /// </summary>
        public byte RTCHour;

		/// <summary>
		/// RTCMinute
		/// </summary>
		public byte RTCMinute;

		/// <summary>
		/// RTCSeconds
		/// </summary>
		public byte RTCSeconds;

		/// <summary>
		/// RTCYear
		/// </summary>
		public byte RTCYear;

		/// <summary>
		/// RTCMonth
		/// </summary>
		public byte RTCMonth;

		/// <summary>
		/// RTCDay
		/// </summary>
		public byte RTCDay;


        public string DataToString()
        {
            string Data = "";
			Data = Data + RTCHour + ",";
			Data = Data + RTCMinute + ",";
			Data = Data + RTCSeconds + ",";
			Data = Data + RTCYear + ",";
			Data = Data + RTCMonth + ",";
			Data = Data + RTCDay;

            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_Standard

    public struct SU1EPA_ExtPositionMsg_Standard
    {
        /// <summary>
        /// Speed
        /// </summary>
        public float EPA_Speed;

        public int EPA_Mileage;

        public int EPA_RPM;

        public float EPA_Voltage;

        public string MITATOExtend;

        public string DataToString()
        {
            string Data = "";
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_GeoFence

    /// <summary>
    /// Index of the geofence behind a position report, written as one decimal number.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_GeoFence
    {
        public byte GeoFenceIndex;

        public string DataToString()
        {

            string Data = "";
            Data = Data + GeoFenceIndex;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_RFID

    /// <summary>
    /// RFID text copied unchanged; null gives an empty string.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_RFID
    {
        public string RFID;

        public string DataToString()
        {
            string Data = "";
            Data = Data + RFID;
            return Data;
        }

    }


    #endregion

    #region struct SU1EPA_ExtPositionMsg_FUEL

    /// <summary>
    /// Fuel sensor readings written as "Frequency,Temperature,TankLevel". Temperature is unsigned,
    /// so it cannot hold a negative value.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_FUEL
    {
        public ushort Frequency;

        public ushort Temperature;

        public ushort TankLevel;

        public string DataToString()
        {
            string Data = "";

            Data = Data + Frequency + ",";
            Data = Data + Temperature + ",";
            Data = Data + TankLevel;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_BackDistance

    /// <summary>
    /// Single integer written in decimal, including a minus sign when negative.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_BackDistance
    {
        public int BackDistance;

        public string DataToString()
        {
            string Data = "";
            Data = Data + BackDistance;
            return Data;
        }

    }


    #endregion

    #region struct SU1EPA_ExtPositionMsg_BarCode

    /// <summary>
    /// Bar code text copied unchanged; null gives an empty string.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_BarCode
    {
        public string BarCode;

        public string DataToString()
        {
            string Data = "";
            Data = Data + BarCode;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_EngineAlert

    /// <summary>
    /// External voltage reading written as one unsigned decimal.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_EngineAlert
    {
        public ushort ExtVoltage;

        public string DataToString()
        {
            string Data = "";
            Data = Data + ExtVoltage;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_SpeedAlert

    /// <summary>
    /// Speed alert figures written as "MaxSpeed,AvgSpeed,Duration".
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_SpeedAlert
    {
        public ushort MaxSpeed;

        public ushort AvgSpeed;

        public ushort Duration;

        public string DataToString()
        {
            string Data = "";
            Data = Data + MaxSpeed + ",";
            Data = Data + AvgSpeed + ",";
            Data = Data + Duration;
            return Data;
        }

    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_PowerAlert

    public struct SU1EPA_ExtPositionMsg_PowerAlert
    {
        public ushort MainVoltage;

        public ushort BatteryVoltage;

        public string DataToString()
        {
            string Data = "";
            Data = Data + MainVoltage + ",";
            Data = Data + BatteryVoltage + ",";
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_ImpactDetectedAlert

    /// <summary>
    /// Impact readings on three signed axes, so negatives show with a minus sign: -3, 0 and 12 give
    /// "-3,0,12".
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_ImpactDetectedAlert
    {
        public sbyte XAsis;

        public sbyte YAsis;

        public sbyte ZAsis;

        public string DataToString()
        {
            string Data = "";
            Data = Data + XAsis + ",";
            Data = Data + YAsis + ",";
            Data = Data + ZAsis;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_Idle

    /// <summary>
    /// Idle duration written as one unsigned decimal.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_Idle
    {
        public ushort IdleDuration;

        public string DataToString()
        {
            string Data = "";
            Data = Data + IdleDuration;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_J1979

    /// <summary>
    /// OBD readings written as nineteen comma-separated numbers in declared order, from MILS to
    /// OBDO, each as its raw integer value with no scaling.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_J1979
    {
        public byte MILS;

        public byte CELV;

        public byte ECT;

        public byte FP;

        public byte IMAP;

        public ushort ERPM;

        public byte VS;

        public byte IAT;

        public ushort MAFAFR;

        public byte TP;

        public ushort RTSES;

        public ushort DTWMILO;

        public byte FLI;

        public byte BP;

        public ushort CMV;

        public byte AAT;

        public byte APP;

        public ushort TFU;

        public ushort OBDO;

        public string DataToString()
        {
            string Data = "";
            Data = Data + MILS + ",";
            Data = Data + CELV + ",";
            Data = Data + ECT + ",";
            Data = Data + FP + ",";
            Data = Data + IMAP + ",";
            Data = Data + ERPM + ",";
            Data = Data + VS + ",";
            Data = Data + IAT + ",";
            Data = Data + MAFAFR + ",";
            Data = Data + TP + ",";
            Data = Data + RTSES + ",";
            Data = Data + DTWMILO + ",";
            Data = Data + FLI + ",";
            Data = Data + BP + ",";
            Data = Data + CMV + ",";
            Data = Data + AAT + ",";
            Data = Data + APP + ",";
            Data = Data + TFU + ",";
            Data = Data + OBDO;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_OBDDTC

    public struct SU1EPA_ExtPositionMsg_OBDDTC
    {
        public ushort DTC;

        public string TroubleCode;

        /// <summary>
        /// Unlike the other types, this wraps the text code in parentheses after the number: DTC 5
        /// with TroubleCode "abc" gives "5(abc)".
        /// </summary>
        public string DataToString()
        {
            string Data = "";
            Data = Data + DTC + "(";
            Data = Data + TroubleCode+ ")";
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_J1939_301

    /// <summary>
    /// J1939 readings written as eleven comma-separated raw values in declared order; HRTVD and
    /// ADTC are uint, so they can exceed the ushort range.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_J1939_301
    {
        public byte APP1;

        public byte FL;

        public byte ETBP;

        public byte ECT;

        public ushort EOT1;

        public ushort EFR;

        public ushort ES;

        public ushort AW;

        public uint HRTVD;

        public ushort TVS;

        public uint ADTC;

        public string DataToString()
        {
            string Data = "";
            Data = Data + APP1 + ",";
            Data = Data + FL + ",";
            Data = Data + ETBP + ",";
            Data = Data + ECT + ",";
            Data = Data + EOT1 + ",";
            Data = Data + EFR + ",";
            Data = Data + ES + ",";
            Data = Data + AW + ",";
            Data = Data + HRTVD + ",";
            Data = Data + TVS + ",";
            Data = Data + ADTC;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_J1939_302

    /// <summary>
    /// Four J1939 values written as "APP1,ES,BPP,ALBA".
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_J1939_302
    {
        public byte APP1;

        public ushort ES;

        public byte BPP;

        public byte ALBA;

        public string DataToString()
        {
            string Data = "";
            Data = Data + APP1 + ",";
            Data = Data + ES + ",";
            Data = Data + BPP + ",";
            Data = Data + ALBA;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_J1939_303

    public struct SU1EPA_ExtPositionMsg_J1939_303
    {
        public uint HRTVD;

        public byte PAOTAP;

        public uint Tachograph;

        public ushort TVS;

        public byte DC1;

        public byte FSII;

        public ulong DC2;

        public string DataToString()
        {
            string Data = "";

            Data = Data + HRTVD + ",";
            Data = Data + Tachograph + ",";
            Data = Data + TVS + ",";
            Data = Data + FSII;
            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_J1939_304

    /// <summary>
    /// Five J1939 values written as "ECT,EOT1,ETHOO,ETFU,AW" in raw integer form.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_J1939_304
    {
        public byte ECT;

        public ushort EOT1;

        public uint ETHOO;

        public uint ETFU;

        public ushort AW;

        public string DataToString()
        {
            string Data = "";
            Data = Data + ECT + ",";
            Data = Data + EOT1 + ",";
            Data = Data + ETHOO + ",";
            Data = Data + ETFU + ",";
            Data = Data + AW;

            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_J1939_305

    /// <summary>
    /// Eight J1939 values written in declared order from PBS to CC.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_J1939_305
    {
        public byte PBS;

        public byte FL;

        public byte ETBP;

        public byte EIM1T;

        public ushort EFR;

        public ushort EIFE;

        public byte PS;

        public byte CC;


        public string DataToString()
        {
            string Data = "";
            Data = Data + PBS + ",";
            Data = Data + FL + ",";
            Data = Data + ETBP + ",";
            Data = Data + EIM1T + ",";
            Data = Data + EFR + ",";
            Data = Data + EIFE + ",";
            Data = Data + PS + ",";
            Data = Data + CC;

            return Data;
        }
    }
    #endregion

    #region struct SU1EPA_ExtPositionMsg_OBDRPM

    /// <summary>
    /// Engine RPM value written as one unsigned decimal.
    /// </summary>
    public struct SU1EPA_ExtPositionMsg_OBDRPM
    {
        public ushort ERPM;

        public string DataToString()
        {
            string Data = "";
          
            Data = Data + ERPM;
            return Data;
        }
    }
    #endregion
}
