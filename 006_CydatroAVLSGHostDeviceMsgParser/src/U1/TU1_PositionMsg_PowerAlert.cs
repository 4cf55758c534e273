/*
 * Defines position messages that each add one typed block of extension data after the GPS position
 * handled by TU1_PositionMsg_GPS. The parsing constructor calls paser, which lets the base read
 * the position and then builds the class's extension from the bytes counted beyond
 * PositionBodySize. DataToString, DataToStruct and GetBinary each start from the base result and
 * append or attach the extension held in the private BaseData field; when BaseData is null they
 * return just the base part. Import reverses DataToStruct by restoring the base fields and casting
 * the struct's extension back to the class's own extension type.
 */
using System.Text;
using System.IO;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1
{
    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_PowerAlert. Every class below
    /// repeats this structure with its own extension type, so a change to the shared pattern has to
    /// be made in each class separately.
    /// </summary>
    public class TU1_PositionMsg_PowerAlert : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until paser finds enough bytes or Import supplies a record that carries an
        /// extension. DataToString and GetBinary then leave the extension out.
        /// </summary>
        private TU1_ExtendPosData_PowerAlert BaseData;

        /// <summary>
        /// Leaves BaseData null, so until Import supplies an extension every output method returns
        /// only what the base class produces.
        /// </summary>
        public TU1_PositionMsg_PowerAlert() : base() { }

        /// <summary>
        /// Without an explicit initializer this constructor first runs the base parameterless
        /// constructor and then parses. Any exception from paser propagates out of the constructor,
        /// so no half-built object is returned.
        /// </summary>
        public TU1_PositionMsg_PowerAlert(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        /// <summary>
        /// Parses in two stages, position first and extension second; the order matters because the
        /// extension length is derived from values the base exposes.
        /// </summary>
        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            // bodyData is passed by ref, so the length check and the extension constructor below
            // see whatever array base.paser leaves in the variable.
            base.paser(msginfo, ref bodyData);
            // The extension length is the whole data length minus the fixed position size; for
            // example, FDataLength 40 and PositionBodySize 28 give datalen 12.
            int datalen = FDataLength - PositionBodySize;
            // With datalen 12, a 10-byte array skips the extension and BaseData stays null, while
            // a 12-byte or longer array passes. If datalen is 0 or negative, the test passes for
            // any array, including an empty one, and the extension is built with that length.
            if (bodyData.Length >= datalen)
            {
                // The extension constructor gets the whole array together with datalen, not a
                // slice of it.
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_PowerAlert(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            // 256 is only the starting capacity; longer text makes the builder grow.
            StringBuilder sb = new System.Text.StringBuilder(256);
            // The base text comes first, so the combined string opens with the same fields a plain
            // GPS message produces.
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // The comma is written only together with the extension, so a message without one
                // has no trailing separator.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Hands over the BaseData reference itself, null included, so the struct and this
            // message point at one extension object.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            // Base fields are restored before the extension, so this override only adds the
            // extension step.
            base.Import(PosData);
            // A null extension leaves BaseData as it was, so importing into an object that already
            // holds an extension keeps the old one. The cast throws InvalidCastException if the
            // struct carries another extension type, such as one produced by DataToStruct of an
            // Idle message.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_PowerAlert)PosData.ExtendPosData;

        }
        /// <summary>
        /// Writes the position bytes, then the extension bytes, in the same order paser reads them.
        /// The extension bytes are written only when parsing or Import set BaseData.
        /// </summary>
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            // Write(byte[]) adds the raw bytes with no length prefix, so nothing in the output
            // marks where the position bytes end and the extension bytes begin.
            bw.Write(base.GetBinary());
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            // ToArray returns the whole stream content whatever the current position is, so no
            // seek back to the start is needed.
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_ImpactDetectedAlert, built and
    /// output exactly like the class above.
    /// </summary>
    public class TU1_PositionMsg_ImpactDetectedAlert : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_ImpactDetectedAlert BaseData;

        /// <summary>
        /// Creates an empty message for Import to fill; BaseData stays null until then.
        /// </summary>
        public TU1_PositionMsg_ImpactDetectedAlert() : base() { }

        public TU1_PositionMsg_ImpactDetectedAlert(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // For an instance of this class, the paser override below is the one that runs, even
            // though the call is made from the constructor.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // For example, FDataLength 36 minus PositionBodySize 28 leaves 8 bytes for the
            // extension.
            int datalen = FDataLength - PositionBodySize;
            // An array shorter than datalen skips the extension, and the message then reports only
            // its position.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_ImpactDetectedAlert(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                sb.Append(",");
                // Whatever the extension's own DataToString returns is appended unchanged after
                // the comma.
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // If no extension was parsed, ExtendPosData on the returned struct is null, and Import
            // treats that as leaving BaseData alone.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // The cast accepts only this class's extension type, so a struct whose extension came
            // from another message class makes Import throw after base.Import has already run.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_ImpactDetectedAlert)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            // A new stream is created on every call, so each call returns a new array.
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_Idle.
    /// </summary>
    public class TU1_PositionMsg_Idle : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_Idle BaseData;

        public TU1_PositionMsg_Idle() : base() { }

        public TU1_PositionMsg_Idle(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parsing happens inside the constructor, so the object holds its position and, when
            // enough bytes were present, its extension as soon as it exists.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // FDataLength 28 with PositionBodySize 28 gives 0 here, and the check below then
            // passes for any array.
            int datalen = FDataLength - PositionBodySize;
            if (bodyData.Length >= datalen)
            {
                // The extension is built only after base.paser returns, so it sees bodyData as the
                // base left it.
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_Idle(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            // Without an extension the result is exactly base.DataToString().
            if (BaseData != null)
            {
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // The struct receives the same extension object BaseData refers to, not a copy.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Importing a struct whose extension is null keeps any extension this object parsed
            // earlier.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_Idle)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            // The position bytes come first; the extension bytes, if any, follow them directly.
            bw.Write(base.GetBinary());
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_TemperatureSensor.
    /// </summary>
    public class TU1_PositionMsg_TemperatureSensor : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_TemperatureSensor BaseData;

        public TU1_PositionMsg_TemperatureSensor() : base() { }

        public TU1_PositionMsg_TemperatureSensor(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Runs the two-stage parse below: position first, extension second.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // The extension gets whatever FDataLength counts beyond the fixed position size; 50
            // minus 28, for instance, leaves 22.
            int datalen = FDataLength - PositionBodySize;
            // Extra bytes past datalen do not block the extension; only a shorter array does.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_TemperatureSensor(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // One comma joins the position text and the extension text, and no comma is added
                // without an extension.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Null is passed through when no extension was parsed or imported.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // The cast can throw only when ExtendPosData is non-null and of another type; a null
            // extension never reaches it.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_TemperatureSensor)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Extension bytes are written only when BaseData is set, so a message parsed from too
            // few bytes serialises to the position bytes alone.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1979.
    /// </summary>
    public class TU1_PositionMsg_J1979 : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1979 BaseData;

        public TU1_PositionMsg_J1979() : base() { }

        public TU1_PositionMsg_J1979(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Constructor that parses at once; the parameterless one above leaves the message for
            // Import instead.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            // Base parsing runs first and may replace bodyData, since it takes the array by ref.
            base.paser(msginfo, ref bodyData);
            // With FDataLength 32 and PositionBodySize 28, datalen is 4.
            int datalen = FDataLength - PositionBodySize;
            // A 3-byte array against datalen 4 leaves BaseData null; 4 bytes or more build the
            // extension.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1979(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // The comma appears only when an extension follows it.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Sets the extension on the struct the base produced, so all base fields stay as the
            // base filled them.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // The struct's extension has to be a TU1_ExtendPosData_J1979 here; any other non-null
            // type throws on the cast.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1979)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // The extension's bytes are appended as returned, with no length prefix in front of
            // them.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1979_OBDDTC.
    /// </summary>
    public class TU1_PositionMsg_J1979_OBDDTC : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1979_OBDDTC BaseData;

        public TU1_PositionMsg_J1979_OBDDTC() : base() { }

        public TU1_PositionMsg_J1979_OBDDTC(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses on construction; exceptions from parsing leave the caller with no object.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // datalen is FDataLength minus PositionBodySize; 44 minus 28 gives 16.
            int datalen = FDataLength - PositionBodySize;
            if (bodyData.Length >= datalen)
            {
                // Only reached when bodyData holds at least datalen bytes.
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1979_OBDDTC(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                sb.Append(",");
                // The extension text follows the base text after a single comma.
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // The struct gets the BaseData reference, which is null when nothing was parsed or
            // imported.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // A null ExtendPosData keeps the current BaseData rather than clearing it.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1979_OBDDTC)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Extension bytes follow the position bytes directly, with nothing in between.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_301.
    /// </summary>
    public class TU1_PositionMsg_J1939_301 : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_301 BaseData;

        public TU1_PositionMsg_J1939_301() : base() { }

        public TU1_PositionMsg_J1939_301(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // The override below runs for this instance, so the extension is parsed as part of
            // construction.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // For example, FDataLength 40 and PositionBodySize 28 leave 12 bytes for this
            // extension.
            int datalen = FDataLength - PositionBodySize;
            // An array shorter than datalen leaves the message with only its position.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_301(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                sb.Append(",");
                // Appended only when BaseData is set; otherwise the string ends with the base
                // text.
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Passes the extension object itself, so a later Import of this struct into another
            // message shares it.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // The cast requires a TU1_ExtendPosData_J1939_301 and throws for any other extension
            // type.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_301)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Skipped when BaseData is null, so the output is then the base bytes alone.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            // The returned array is a new one built for this call.
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_302.
    /// </summary>
    public class TU1_PositionMsg_J1939_302 : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_302 BaseData;

        public TU1_PositionMsg_J1939_302() : base() { }

        public TU1_PositionMsg_J1939_302(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses immediately, position first and extension second.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // datalen comes out as 0 when FDataLength equals PositionBodySize.
            int datalen = FDataLength - PositionBodySize;
            // With datalen 0 this test passes for any array, so the extension is still built, with
            // length 0.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_302(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                sb.Append(",");
                // Adds the extension text after one comma, only when an extension exists.
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // The struct carries null when no extension is held.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Leaves BaseData unchanged when the struct carries no extension.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_302)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            // Writes the position bytes before any extension bytes.
            bw.Write(base.GetBinary());
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_303.
    /// </summary>
    public class TU1_PositionMsg_J1939_303 : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_303 BaseData;

        public TU1_PositionMsg_J1939_303() : base() { }

        public TU1_PositionMsg_J1939_303(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parsing is done in the constructor; paser takes bodyData by ref, so base parsing can
            // replace the local array.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // For example, 60 minus 28 gives datalen 32.
            int datalen = FDataLength - PositionBodySize;
            // A 31-byte array then skips the extension; 32 bytes or more build it.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_303(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // The separator is tied to the extension, so the base text never ends with a stray
                // comma.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Shares the extension object with the struct rather than copying it.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Any extension type other than TU1_ExtendPosData_J1939_303 makes this cast throw.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_303)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // The extension's bytes are appended without a length prefix.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_304.
    /// </summary>
    public class TU1_PositionMsg_J1939_304 : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_304 BaseData;

        public TU1_PositionMsg_J1939_304() : base() { }

        public TU1_PositionMsg_J1939_304(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // The constructor hands the body straight to paser.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // datalen is what FDataLength counts beyond the position; 38 minus 28 gives 10.
            int datalen = FDataLength - PositionBodySize;
            // Too few bytes leave BaseData null, and every output method then falls back to the
            // base result.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_304(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Appended after the base text only when an extension exists.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Null here means no extension was parsed or imported.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Skips the cast entirely when the struct has no extension.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_304)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // No extension bytes are written when BaseData is null.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_305.
    /// </summary>
    public class TU1_PositionMsg_J1939_305 : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_305 BaseData;

        public TU1_PositionMsg_J1939_305() : base() { }

        public TU1_PositionMsg_J1939_305(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses on construction; the parameterless constructor is the one to use with Import.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // With FDataLength 42 and PositionBodySize 28, datalen is 14.
            int datalen = FDataLength - PositionBodySize;
            // At least 14 bytes must be present for the extension to be built.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_305(msginfo, bodyData, datalen);
            }
        }

        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Single comma between the base text and the extension text.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // The struct keeps the base fields and gains this message's extension reference.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Only a TU1_ExtendPosData_J1939_305 is accepted by the cast.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_305)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Position bytes come first, then any extension bytes.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_OBDDTC.
    /// </summary>
    public class TU1_PositionMsg_J1939_OBDDTC : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_OBDDTC BaseData;

        public TU1_PositionMsg_J1939_OBDDTC() : base() { }

        public TU1_PositionMsg_J1939_OBDDTC(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses immediately through the override below.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // For example, FDataLength 48 and PositionBodySize 28 give datalen 20.
            int datalen = FDataLength - PositionBodySize;
            // A shorter array leaves the message with only its position.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_OBDDTC(msginfo, bodyData, datalen);
            }
        }

        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Added only together with the extension text.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Null is passed on when there is no extension.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Keeps the existing BaseData when the struct's extension is null.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_OBDDTC)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Bytes from the extension follow the position bytes with no separator.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_OBDRPM.
    /// </summary>
    public class TU1_PositionMsg_J1939_OBDRPM : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_OBDRPM BaseData;

        public TU1_PositionMsg_J1939_OBDRPM() : base() { }

        public TU1_PositionMsg_J1939_OBDRPM(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parsing runs inside the constructor.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // FDataLength 30 minus PositionBodySize 28 leaves datalen 2.
            int datalen = FDataLength - PositionBodySize;
            // A 1-byte array skips the extension; 2 bytes or more build it.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_OBDRPM(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Appended after the base text only when an extension exists.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // The struct and this message then refer to the same extension object.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Throws on the cast when the struct's extension is of another type.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_OBDRPM)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Left out when BaseData is null.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_OBDECT.
    /// </summary>
    public class TU1_PositionMsg_J1939_OBDECT : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_OBDECT BaseData;

        public TU1_PositionMsg_J1939_OBDECT() : base() { }

        public TU1_PositionMsg_J1939_OBDECT(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses as part of construction.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // 34 minus 28 gives datalen 6, for example.
            int datalen = FDataLength - PositionBodySize;
            // Fewer than datalen bytes means no extension.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_OBDECT(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Comma added only ahead of extension text.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Null when nothing was parsed or imported.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // A null extension keeps the current BaseData.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_OBDECT)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Extension bytes are appended after the position bytes.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_OBDPDL.
    /// </summary>
    public class TU1_PositionMsg_J1939_OBDPDL : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_OBDPDL BaseData;

        public TU1_PositionMsg_J1939_OBDPDL() : base() { }

        public TU1_PositionMsg_J1939_OBDPDL(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses in the constructor via the override below.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // For example, FDataLength 31 and PositionBodySize 28 give 3.
            int datalen = FDataLength - PositionBodySize;
            // Needs at least datalen bytes; longer arrays also pass.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_OBDPDL(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Separator written only with an extension.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Hands on the extension reference, which may be null.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // The cast requires this class's own extension type.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_OBDPDL)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Written only when an extension is held.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_OBDLFL.
    /// </summary>
    public class TU1_PositionMsg_J1939_OBDLFL : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_OBDLFL BaseData;

        public TU1_PositionMsg_J1939_OBDLFL() : base() { }

        public TU1_PositionMsg_J1939_OBDLFL(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses immediately on construction.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // 33 minus 28 gives datalen 5, for example.
            int datalen = FDataLength - PositionBodySize;
            // A shorter array leaves BaseData null.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_OBDLFL(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Comma only when an extension follows.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // The struct shares this message's extension object.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // A null extension in the struct leaves BaseData as it was.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_OBDLFL)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Extension bytes follow the position bytes directly.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_OBDAFE.
    /// </summary>
    public class TU1_PositionMsg_J1939_OBDAFE : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_OBDAFE BaseData;

        public TU1_PositionMsg_J1939_OBDAFE() : base() { }

        public TU1_PositionMsg_J1939_OBDAFE(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parsing runs inside the constructor.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // For example, FDataLength 36 and PositionBodySize 28 give 8.
            int datalen = FDataLength - PositionBodySize;
            // At least datalen bytes are required to build the extension.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_OBDAFE(msginfo, bodyData, datalen);
            }
        }

        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // Written only when an extension is present.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Null when no extension is held.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Any other extension type makes this cast throw.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_OBDAFE)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Skipped when BaseData is null.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Position message whose extension is a TU1_ExtendPosData_J1939_OBDTFU.
    /// </summary>
    public class TU1_PositionMsg_J1939_OBDTFU : TU1_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsed or imported. GetBinary then writes only the position bytes.
        /// </summary>
        private TU1_ExtendPosData_J1939_OBDTFU BaseData;

        public TU1_PositionMsg_J1939_OBDTFU() : base() { }

        public TU1_PositionMsg_J1939_OBDTFU(TU1_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses on construction through the override below.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1_MsgInfo msginfo, ref byte[] bodyData)
        {
            base.paser(msginfo, ref bodyData);
            // 37 minus 28 gives datalen 9, for example.
            int datalen = FDataLength - PositionBodySize;
            // Fewer bytes than datalen leave the message with only its position.
            if (bodyData.Length >= datalen)
            {
                BaseData = new Cydatro.AVLS.GHost.DeviceMsgParser.U1.TU1_ExtendPosData_J1939_OBDTFU(msginfo, bodyData, datalen);
            }
        }
        public override string DataToString()
        {
            StringBuilder sb = new System.Text.StringBuilder(256);
            sb.Append(base.DataToString());
            if (BaseData != null)
            {
                // A comma is added only when extension text follows.
                sb.Append(",");
                sb.Append(BaseData.DataToString());
            }
            return sb.ToString();
        }
        public override SU1_PositionMsg DataToStruct()
        {
            SU1_PositionMsg position = base.DataToStruct();
            // Passes the extension reference, null included.
            position.ExtendPosData = BaseData;
            return position;
        }

        public override void Import(SU1_PositionMsg PosData)
        {
            base.Import(PosData);
            // Keeps BaseData when the struct carries no extension.
            if (PosData.ExtendPosData != null)
                BaseData = (TU1_ExtendPosData_J1939_OBDTFU)PosData.ExtendPosData;

        }
        public override byte[] GetBinary()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(base.GetBinary());
            // Extension bytes come after the position bytes.
            if (BaseData != null)
                bw.Write(BaseData.GetBinary());
            // Returns a new array holding everything written to the stream.
            return ms.ToArray();
        }
    }
}
