/*
 * Turns raw U1 device payloads into message objects and builds the binary acknowledgement sent
 * back for them. The static factories MakePositionMsg and MakeATRequestCommand read a numeric
 * message ID or a text command key from the front of the payload and pick a concrete subclass,
 * which then gets the whole payload to parse. TU1_TextMsg, TU1_Garmin, TU1_Acknowledgement and
 * TU1_ErrorResponse_Message parse their own bodies in their constructors. Parsing goes through
 * TByteArray helpers that take the array by ref, and later indexing from 0 shows the code relies
 * on them to consume bytes from the front. Several classes expose Get_BinaryMsgAck, which reuses
 * the transaction ID of the received GPRS header to build a TU1_BinaryAck.
 */
using System;
using System.Collections.Generic;
using System.Text;


using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// Holds the modem ID, message ID and data length shared by position-style messages;
    /// FPosMsgType is protected with no public setter, so only subclasses can assign it.
    /// </summary>
    public abstract class TU1_PositionMsg : TBaseMsg
    {
        protected UInt64 FModemID= 0;
        protected UInt16 FMessageID=0;
        protected UInt16 FDataLength = 0;
        protected EPositionMsg_MsgType FPosMsgType;

        public TU1_PositionMsg()
        {
        }


        #region Encapsulation Gen-request

        /// <summary>
        /// Encapsulation Gen-request
        /// </summary>
        public TU1_BinaryAck Get_BinaryMsgAck()
        {
            // Casts MsgInfo to TU1_MsgInfo and its Header to TU1_Header_GPRS, so this throws
            // InvalidCastException when the message did not arrive with a GPRS header; the ack
            // echoes that header's transaction ID.
            TU1_BinaryAck obj = TU1_BinaryAck.MakeBinaryAck(((TU1_Header_GPRS)((TU1_MsgInfo)MsgInfo).Header).FTransactionID);
            return obj;
        }
        #endregion
        #region Propertys
        public ulong ModemID
        {
            get { return FModemID; }
            set { FModemID = value; }
        }

        public UInt16 MessageID
        {
            get { return FMessageID; }
            set { FMessageID = value; }
        }


        public UInt16 DataLength
        {
            get
            {
                return FDataLength;
            }
            set
            {
                FDataLength = value;
            }
        }

        public EPositionMsg_MsgType PosMsgType
        {
            get { return FPosMsgType; }
        }
        #endregion

        #region Static Method
        /// <summary>
        /// Peeks at the message ID without building a message, so the factory can choose a subclass
        /// first.
        /// </summary>
        public static UInt16 GetMessageID(Byte[] data, EMsgConnectionType conntype)
        {
            switch (conntype)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    // On binary links the first eight bytes are read and discarded, then the next
                    // two give the ID; because data is a by-value parameter, reassignments through
                    // ref change only this local copy of the reference.
                    TByteArray.UInt64ConvertSequela(ref data);
                    return TByteArray.UInt16ConvertSequela(ref data);
                case EMsgConnectionType.console:
                case EMsgConnectionType.sms:
                    // Encoding.Unicode is UTF-16 little-endian, so console and SMS text must
                    // arrive as two bytes per character.
                    string infos = System.Text.Encoding.Unicode.GetString(data);
                    List<String> messageInfo = TByteArray.divideSring(infos, ",");
                    // Needs at least 14 comma-separated fields and takes index 8, the ninth field;
                    // UInt16.Parse throws FormatException on non-numeric text and
                    // OverflowException above 65535.
                    if (messageInfo.Count >= 14)
                    {
                        return UInt16.Parse(messageInfo[8]);
                    }
                    break;
            }
            // Other connection types and short text return 0, which the factory then matches like
            // any other ID.
            return 0;
        }

        /// <summary>
        /// Dispatches on the message ID and hands the untouched payload to the chosen constructor,
        /// which parses it from the start.
        /// </summary>
        public static TU1_PositionMsg MakePositionMsg(TU1_MsgInfo msginfo, Byte[] data)
        {
            switch (GetMessageID(data, msginfo.ConnectionType))
            {
                // Normal, long and partial position reports all use the same parser.
                case (ushort)EMsgID.U1_MsgPos:
                        return new TU1_PositionMsg_MsgPos(msginfo, data);
                case (ushort)EMsgID.U1_LongMsgPos:
                        return new TU1_PositionMsg_MsgPos(msginfo, data);
                case (ushort)EMsgID.U1_PartialMsgPos:
                    return new TU1_PositionMsg_MsgPos(msginfo, data);


                case (ushort)EMsgID.U1_RFID:
                        return new TU1_PositionMsg_RFID(msginfo, data);


                // Registered and unregistered immobilizer events share one class.
                case (ushort)EMsgID.U1_ImmobilizerUnreg:
                    return new TU1_PositionMsg_IButton(msginfo, data);
                case (ushort)EMsgID.U1_ImmobilizerReg:
                    return new TU1_PositionMsg_IButton(msginfo, data);

                case (ushort)EMsgID.U1_BarCodeData:
                    return new TU1_PositionMsg_BarCode(msginfo, data);
                    


                case (ushort)EMsgID.U1_FueldChangedAlert:
                        return new TU1_PositionMsg_EngineAlert(msginfo, data);


                case (ushort)EMsgID.U1_SpeedAlert:
                        return new TU1_PositionMsg_SpeedAlert(msginfo, data);

                // All five power-related alerts share one class.
                case (ushort)EMsgID.U1_ReeferBatteryLowAlert:
                        return new TU1_PositionMsg_PowerAlert(msginfo, data);
                case (ushort)EMsgID.U1_ReeferBatteryLowPowerCorrupt:
                        return new TU1_PositionMsg_PowerAlert(msginfo, data);
                case (ushort)EMsgID.U1_VehicleBatteryLowAlert:
                        return new TU1_PositionMsg_PowerAlert(msginfo, data);
                case (ushort)EMsgID.U1_UnitLowPowerRestore:
                        return new TU1_PositionMsg_PowerAlert(msginfo, data);
                case (ushort)EMsgID.U1_BackupBatteryLowAlert:
                        return new TU1_PositionMsg_PowerAlert(msginfo, data);

                case (ushort)EMsgID.U1_ImpactDetectedAlert:
                        return new TU1_PositionMsg_ImpactDetectedAlert(msginfo, data);
                case (ushort)EMsgID.U1_ImpactDetectedLowMagnitudeAlert:
                        return new TU1_PositionMsg_ImpactDetectedAlert(msginfo, data);
                case (ushort)EMsgID.U1_ImpactDetectedHighMagnitudeAlert:
                        return new TU1_PositionMsg_ImpactDetectedAlert(msginfo, data);
                case (ushort)EMsgID.U1_IdleStarted:
                        return new TU1_PositionMsg_Idle(msginfo, data);
                case (ushort)EMsgID.U1_IdleEnded:
                    return new TU1_PositionMsg_Idle(msginfo, data);

                case (ushort)EMsgID.U1_GeofenceEntry:
                        return new TU1_PositionMsg_Geofence(msginfo, data);
                case (ushort)EMsgID.U1_GeofenceExit:
                        return new TU1_PositionMsg_Geofence(msginfo, data);


                case (ushort)EMsgID.U1_Heartbeat:
                        return new TU1_PositionMsg_MsgHeartBeat(msginfo, data);





                case (ushort)EMsgID.U1_FUELL:
                        return new TU1_PositionMsg_FUEL(msginfo, data);


                // The ambient reading and the three sensor readings share one class.
                case (ushort)EMsgID.U1_AmbientTemperature:
                case (ushort)EMsgID.U1_TemperatureSensor1:
                case (ushort)EMsgID.U1_TemperatureSensor2:
                case (ushort)EMsgID.U1_TemperatureSensor3:
                    return new TU1_PositionMsg_TemperatureSensor(msginfo, data);



                case (ushort)EMsgID.U1_GeoCCD_FAKE:
                    return new TU1_PositionMsg_MsgCCD(msginfo, data);

                case (ushort)EMsgID.U1_J1708:
                    return new TU1_PositionMsg_J1979(msginfo, data);


                    #region J1939_OBDPDU
                    #region base OBD
                case (ushort)EMsgID.U1_J1939_OBD_Base1:
                    return new TU1_PositionMsg_J1939_301(msginfo, data);
                case (ushort)EMsgID.U1_J1939_OBD_Base2:
                    return new TU1_PositionMsg_J1939_302(msginfo, data);
                case (ushort)EMsgID.U1_J1939_OBD_Base3:
                    return new TU1_PositionMsg_J1939_303(msginfo, data);
                case (ushort)EMsgID.U1_J1939_OBD_Base4:
                    return new TU1_PositionMsg_J1939_304(msginfo, data);
                case (ushort)EMsgID.U1_J1939_OBD_Base5:
                    return new TU1_PositionMsg_J1939_305(msginfo, data);
                #endregion

                #region event
                case (ushort)EMsgID.U1_J1939_MIL:
                    return new TU1_PositionMsg_J1708_308(msginfo, data);
                case (ushort)EMsgID.U1_J1939_LFL:
                    return new TU1_PositionMsg_J1708_309(msginfo, data);
                case (ushort)EMsgID.U1_J1939_RPM:
                    return new TU1_PositionMsg_J1708_310(msginfo, data);
                #endregion



                #region J1939_OBDPDU
                case (ushort)EMsgID.U1_J1708_OBDDTC:
                    return new TU1_PositionMsg_J1979_OBDDTC(msginfo, data);

                case (ushort)EMsgID.U1_J1939OBD_DTC:
                    return new TU1_PositionMsg_J1939_OBDDTC(msginfo, data);
                case (ushort)EMsgID.U1_J1939OBD_RPM:
                    return new TU1_PositionMsg_J1939_OBDRPM(msginfo, data);
                case (ushort)EMsgID.U1_J1939OBD_ECT:
                    return new TU1_PositionMsg_J1939_OBDECT(msginfo, data);
                case (ushort)EMsgID.U1_J1939OBD_PDL:
                    return new TU1_PositionMsg_J1939_OBDPDL(msginfo, data);

                case (ushort)EMsgID.U1_J1939OBD_LFL:
                    return new TU1_PositionMsg_J1939_OBDLFL(msginfo, data);
                case (ushort)EMsgID.U1_J1939OBD_AFE:
                    return new TU1_PositionMsg_J1939_OBDAFE(msginfo, data);

                case (ushort)EMsgID.U1_J1939OBD_TFU:
                    return new TU1_PositionMsg_J1939_OBDTFU(msginfo, data);
                case (ushort)EMsgID.U1_J1939OBD_JAD:
                    return new TU1_PositionMsg_J1939_OBDJAD(msginfo, data);
                #endregion
                    #endregion
                #region J1708_OBDPDU
                #region event
                case (ushort)EMsgID.U1_J1708OBD_RPM:
                    return new TU1_PositionMsg_J1708_OBDRPM(msginfo, data);
                case (ushort)EMsgID.U1_J1708OBD_LFL:
                    return new TU1_PositionMsg_J1708_OBDLFL(msginfo, data);
                #endregion



                #region J1708_OBDPDU
                case (ushort)EMsgID.U1_J1708OBD_DTC:
                    return new TU1_PositionMsg_J1708_OBDDTC(msginfo, data);

                case (ushort)EMsgID.U1_J1708OBD_ECT:
                    return new TU1_PositionMsg_J1708_OBDECT(msginfo, data);
                case (ushort)EMsgID.U1_J1708OBD_PDL:
                    return new TU1_PositionMsg_J1708_OBDPDL(msginfo, data);


                case (ushort)EMsgID.U1_J1708OBD_AFE:
                    return new TU1_PositionMsg_J1708_OBDAFE(msginfo, data);

                case (ushort)EMsgID.U1_J1708OBD_TFU:
                    return new TU1_PositionMsg_J1708_OBDTFU(msginfo, data);
                #endregion

                #endregion

                // Any unlisted ID, including the 0 GetMessageID returns on failure, is parsed as a
                // plain position report, so this factory never returns null.
                default:
                        return new TU1_PositionMsg_MsgPos(msginfo, data);
            }
        }
        #endregion
    }


    /// <summary>
    /// Base for text AT commands sent by the device; MakeATRequestCommand picks the subclass from
    /// the command key.
    /// </summary>
    public abstract class TU1_ATRequestCommand : TBaseMsg
    {
        public Byte[] Fmsg;
        protected UInt16 FDataLength=0;
        public ECommandType CommandType
        {
            set { FCommandType = value; }
            get { return FCommandType; }
        }
        /// <summary>
        /// Stays none until a subclass or caller assigns a type.
        /// </summary>
        protected ECommandType FCommandType = ECommandType.none;

        public TU1_ATRequestCommand()
        {


        }


        #region Static Method
        public static TU1_ATRequestCommand MakeATRequestCommand(TU1_MsgInfo msginfo, Byte[] data)
        {
            // Copies into a zero-padded buffer of at least 512 bytes: a 40-byte payload gives 512
            // bytes with 472 trailing zeros, a 600-byte payload gives 600 bytes. The subclasses
            // still receive the original data, not this copy.
            Byte[] tmpdata = new Byte[Math.Max(512, data.Length)];
            data.CopyTo(tmpdata, 0);
            // Drops the first two bytes, read as a UInt16, before the rest is turned into text.
            TByteArray.UInt16ConvertSequela(ref tmpdata);
            string infostring = TByteArray.ConvertToString(tmpdata);
            string commandkey = GetCommandkey(infostring);
            // Command keys with no matching case fall through to null, so callers must check the
            // result.
            switch (TU1_MsgParse.GetCommandType(commandkey))
            {
                case ECommandType.U1_ModemID:
                    return new TU1_ATRequestCommand_ModemID(msginfo, data);
                case ECommandType.U1_Getpds:
                    return new TU1_ATRequestCommand_Getpds(msginfo, data);
                case ECommandType.U1_PDSR:
                    return new TU1_ATRequestCommand_PDSR(msginfo, data);
                case ECommandType.U1_HeartBeat:
                    return new TU1_ATRequestCommand_HB(msginfo, data);
            }
            return null;
        }

        /// <summary>
        /// Extracts the name between "$" and "=": for "AT$ABC=1,2" the "=" is at index 6, so
        /// Substring(3, 3) gives "ABC". Without "=", everything after index 2 is returned.
        /// </summary>
        public static string GetCommandkey(string data)
        {
            string commandkey = "";
            // Throws IndexOutOfRangeException when the string is shorter than three characters.
            if (data[2] == '$')
            {
                int index = data.IndexOf("=");
                // Only an "=" after the "$" counts; if there is none and the text stops at the
                // "$", the result is the empty string.
                if (index > 2)
                {
                    commandkey = data.Substring(3, index - 3);
                    return commandkey;
                }
                else if(data.Length>3)
                {
                    commandkey = data.Substring(3);
                    return commandkey;
                }
            }
            return "";
        }

        /// <summary>
        /// Returns the text after the first "=", split on commas: "AT$ABC=1,2" yields "1" and "2".
        /// </summary>
        public static List<string> GetCommandValue(string data)
        {
            string commandvalue = "";
            // With no "=", IndexOf gives -1, so the substring starts at 0 and the whole string is
            // split.
            int index = data.IndexOf("=");
            commandvalue = data.Substring(index + 1, data.Length - (index + 1));
            return TByteArray.divideSring(commandvalue, ",");
        }
        #endregion

    }






    /// <summary>
    /// Free text from the device followed by two timestamps.
    /// </summary>
    public class TU1_TextMsg : TBaseMsg
    {
        protected UInt16 FDataLength=0;

        private String FText=null;
        private DateTime FRTCTime;
        private DateTime FSendingTime;

        public string Text
        {
            get { return FText; }
        }

        public DateTime RTCTime
        {
            get { return FRTCTime; }
        }

        public DateTime SendingTime
        {
            get { return FSendingTime; }
        }

        public UInt16 DataLength
        {
            get
            {
                return FDataLength;
            }
            set
            {
                FDataLength = value;
            }
        }


        /// <summary>
        /// Parses only tcp and udp payloads; for other connection types Text stays null and both
        /// times stay at DateTime.MinValue.
        /// </summary>
        public TU1_TextMsg(TU1_MsgInfo msginfo, Byte[] data, System.Text.Encoding aEncoding)
        {
            MsgInfo = msginfo;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        // Reads the two-byte length first, so what follows starts at the text.
                        FDataLength = TByteArray.UInt16ConvertSequela(ref data);
                        Byte[] tmpbyte = { 0x0D, 0x0A };
                        List<Byte[]> tmpdatalist;
                        // Splits on CR LF; only the first chunk is used as the message text.
                        tmpdatalist = TByteArray.divideStringBin(ref data, tmpbyte);
                        if (tmpdatalist.Count >= 1)
                        {
                            // A supplied encoding decodes before the ASCII filter runs on the
                            // string; without one, the bytes are filtered and then decoded as
                            // ASCII.
                            if(aEncoding != null)
                                FText = TByteArray.ASCIIFilter(aEncoding.GetString(tmpdatalist[0]), TByteArray.EFilterMode.normal);
                            else
                                FText = Encoding.ASCII.GetString(TByteArray.ASCIIFilter(tmpdatalist[0], TByteArray.EFilterMode.normal));
                        }
                        // The bytes checked here are those left after divideStringBin, and they
                        // must hold two six-byte times; if fewer than 12 remain, both times stay
                        // at DateTime.MinValue.
                        if (data.Length >= 12)
                        {


                            try
                            {
                                // Byte order is hour, minute, second, year offset from 2000,
                                // month, day.
                                FRTCTime = new DateTime(data[3] + 2000, data[4], data[5], data[0], data[1], data[2]);
                            }
                            catch
                            {
                                // An out-of-range field such as month 0 or 13 makes the DateTime
                                // constructor throw; the time then falls back to
                                // DateTime.MinValue.
                                FRTCTime = new DateTime();
                            }
                            try
                            {


                                // Same six-byte layout as the RTC time, starting at byte 6.
                                FSendingTime = new DateTime(data[9] + 2000, data[10], data[11], data[6], data[7], data[8]);
                            }
                            catch
                            {
                                FSendingTime = new DateTime();
                            }
                        }
                        break;
                        
                    }
            }
        }



        public override string DataToString()
        {
            string data = "";
            // A null FText becomes empty in the concatenation; each time is written as 14 digits.
            data += FText + "," + FRTCTime.ToString("yyyyMMddHHmmss") + "," + FSendingTime.ToString("yyyyMMddHHmmss");
            return data;
        }
        #region Encapsulation Gen-request

        /// <summary>
        /// Encapsulation Gen-request
        /// </summary>
        public TU1_BinaryAck Get_BinaryMsgAck()
        {
            TU1_BinaryAck obj = TU1_BinaryAck.MakeBinaryAck(((TU1_Header_GPRS)((TU1_MsgInfo)MsgInfo).Header).FTransactionID);
            return obj;
        }
        #endregion
    }
	//define message like "{error Text}"
	public class TU1_ErrorResponse_Message : TErrorResponse
	{
		private Byte[] FStatus;
		/// <summary>
		/// Keeps a reference to the caller's array rather than a copy, so later changes to that
		/// array show up in Status and DataToString.
		/// </summary>
		public TU1_ErrorResponse_Message(TU1_MsgInfo msginfo,Byte[] data)
		{
			FErrorType = EErrorType.Message;
            MsgInfo = msginfo;
			FStatus=data;
		}

		override public string DataToString()
		{
			string data="";
			
			// Renders the raw error bytes through TByteArray.ConvertToString.
			data=TByteArray.ConvertToString(FStatus);
			return data;
		}

		public Byte[] Status
		{
			get
			{
				return FStatus;
			}
		}
		
	}

    /// <summary>
    /// Opaque Garmin payload carried by the device, followed by two timestamps in the same layout
    /// as TU1_TextMsg.
    /// </summary>
    public class TU1_Garmin : TBaseMsg
    {
        protected UInt16 FDataLength;

        private Byte[] FGarminData;
        private DateTime FRTCTime;
        private DateTime FSendingTime;

        public Byte[] GarminData
        {
            get { return FGarminData; }
        }

        public DateTime RTCTime
        {
            get { return FRTCTime; }
        }

        public DateTime SendingTime
        {
            get { return FSendingTime; }
        }

        public UInt16 DataLength
        {
            get
            {
                return FDataLength;
            }
            set
            {
                FDataLength = value;
            }
        }

        /// <summary>
        /// Like TU1_TextMsg, parses only tcp and udp payloads and leaves the other fields at their
        /// defaults for other connection types.
        /// </summary>
        public TU1_Garmin(TU1_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            switch (msginfo.ConnectionType)
            {
                case EMsgConnectionType.tcp:
                case EMsgConnectionType.udp:
                    {
                        FDataLength = TByteArray.UInt16ConvertSequela(ref data);

                        // The declared length covers the payload plus 14 trailing bytes: 2 skipped
                        // bytes and 12 timestamp bytes. A length of 30 gives a 16-byte payload;
                        // the result is clamped to 0 through data.Length, so a short or
                        // inconsistent length does not throw.
                        int garminLength = FDataLength - 14;
                        if (garminLength < 0)
                            garminLength = 0;
                        if (garminLength > data.Length)
                            garminLength = data.Length;
                        // The payload is cut off first, so the timestamp indexes below start right
                        // after it and the two skipped bytes.
                        FGarminData = TByteArray.CutBytes(ref data, 0, garminLength);
                        // Skips two separator bytes, or fewer if the array is already shorter.
                        TByteArray.CutBytes(ref data, 0, Math.Min(2, data.Length));

                        if (data.Length >= 12)
                        {
                            try
                            {
                                // Hour, minute, second, year offset from 2000, month, day; invalid
                                // fields fall back to DateTime.MinValue.
                                FRTCTime = new DateTime(data[3] + 2000, data[4], data[5], data[0], data[1], data[2]);
                            }
                            catch
                            {
                                FRTCTime = new DateTime();
                            }
                            try
                            {
                                FSendingTime = new DateTime(data[9] + 2000, data[10], data[11], data[6], data[7], data[8]);
                            }
                            catch
                            {
                                FSendingTime = new DateTime();
                            }
                        }
                        break;

                    }
            }
        }

        public override string DataToString()
        {
            string data = "";
            // The payload is written as hex, followed by both times as 14-digit strings.
            data += TByteArray.ConverBytesToHex(FGarminData) + "," + FRTCTime.ToString("yyyyMMddHHmmss") + "," + FSendingTime.ToString("yyyyMMddHHmmss");
            return data;
        }

        #region Encapsulation Gen-request

        /// <summary>
        /// Encapsulation Gen-request
        /// </summary>
        public TU1_BinaryAck Get_BinaryMsgAck()
        {
            TU1_BinaryAck obj = TU1_BinaryAck.MakeBinaryAck(((TU1_Header_GPRS)((TU1_MsgInfo)MsgInfo).Header).FTransactionID);
            return obj;
        }
        #endregion
    }

    /// <summary>
    /// Device acknowledgement whose body is a single signed 32-bit status code.
    /// </summary>
    public class TU1_Acknowledgement : TBaseMsg
    {
        private Int32 FStatusCode;
        public TU1_Acknowledgement(TU1_MsgInfo msginfo, Byte[] data)
        {
            MsgInfo = msginfo;
            // The status is read from the start of the body through the TByteArray Int32 helper.
            FStatusCode = TByteArray.Int32ConvertSequela(ref data);
        }
        #region Encapsulation Gen-request

        /// <summary>
        /// Encapsulation Gen-request
        /// </summary>
        public TU1_BinaryAck Get_BinaryMsgAck()
        {
            TU1_BinaryAck obj = TU1_BinaryAck.MakeBinaryAck(((TU1_Header_GPRS)((TU1_MsgInfo)MsgInfo).Header).FTransactionID);
            return obj;
        }
        #endregion
        public override string DataToString()
        {
             return FStatusCode.ToString();
        }
        public Int32 StatusCode
        {
            get
            {
                return FStatusCode;
            }
        }
    }
    /// <summary>
    /// Outgoing acknowledgement, built from a header only and not parsed from device input.
    /// </summary>
    public class TU1_BinaryAck : TBaseMsg
    {
        public TU1_BinaryAck(Byte[] data)
        {
            // Wraps the bytes with connection type none, since this message is sent rather than
            // received.
            MsgInfo = new TU1_MsgInfo(data,EMsgConnectionType.none);
        }
        /// <summary>
        /// Empty hook for subclasses; nothing here calls it.
        /// </summary>
        protected virtual void AnlysisMsgBody(Byte[] data)
        {

        }

        public override string DataToString()
        {
            // Always throws, so log or display code must not call DataToString on an ack.
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// Builds a U1_Acknowledgement header for the given transaction ID and keeps its first four
        /// bytes; DataToBytes must return at least four bytes, or the copy throws
        /// IndexOutOfRangeException.
        /// </summary>
        static public TU1_BinaryAck MakeBinaryAck(UInt16 TransID)
        {
            TU1_Header header = TU1_Header_GPRS.MakeHeader(TransID, EMsgType.U1_Acknowledgement);
            Byte[] tmpdata = header.DataToBytes();
            // A new byte array starts all zero, so bytes 4 and 5 are zero; byte 4 is also set
            // explicitly below.
            Byte[] data = new byte[6];
            data[0] = tmpdata[0];
            data[1] = tmpdata[1];
            data[2] = tmpdata[2];
            data[3] = tmpdata[3];
            data[4] = 0;
            return new TU1_BinaryAck(data);
        }
    }
}
