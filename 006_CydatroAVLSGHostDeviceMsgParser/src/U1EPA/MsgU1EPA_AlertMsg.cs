/*
 * Turns a parsed device message body into a GPS position message plus one type-specific extension
 * record, and converts it back to text, a struct or bytes. Each class extends
 * TU1EPA_PositionMsg_GPS and differs from its neighbours only in the extension type kept in its
 * private BaseData field. Parsing goes through the virtual paser: the GPS base reads its share of
 * the body first, then the extension object is built from the body array as the base leaves it.
 * DataToString, DataToStruct and GetBinary all emit the base part before the extension part.
 * Import restores both parts from a struct, taking the extension only when one is present.
 */
using System.Text;
using System.IO;
namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
    #region
    /// <summary>
    /// Position message whose body carries a TU1EPA_ExtendPosData_BackDistance record after the GPS
    /// fields. Build it from msginfo and a body to parse it at once, or with no arguments and then
    /// fill it through Import.
    /// </summary>
    public class TU1EPA_PositionMsg_BackDistance : TU1EPA_PositionMsg_GPS
    {
        /// <summary>
        /// Extension record for this message. It stays null until paser runs or Import receives a
        /// non-null ExtendPosData, and DataToString and GetBinary dereference it, so one of those
        /// must come first.
        /// </summary>
        private TU1EPA_ExtendPosData_BackDistance BaseData;

        /// <summary>
        /// Leaves BaseData null, so Import with an extension must follow before the text or binary
        /// output is used.
        /// </summary>
        public TU1EPA_PositionMsg_BackDistance()
        {

        }

        public TU1EPA_PositionMsg_BackDistance(TU1EPA_MsgInfo msginfo, byte[] bodyData)
         {
             // The implicit parameterless base constructor has already run when this line
             // executes. The virtual call then goes to this class's override, so both the GPS part
             // and the extension are parsed here.
             paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {
         
             // The base part is parsed first. bodyData is passed by ref, so if the base assigns a
             // different array to it, the next line builds the extension from that array rather
             // than from the caller's.
             base.paser(msginfo, ref bodyData);
             // The extension gets the same msginfo as the base, and the body as it stands after
             // the base call.
             BaseData = new TU1EPA_ExtendPosData_BackDistance(msginfo, bodyData);
         }

        public override string DataToString()
        {
            // 256 is only the starting capacity; longer output makes the builder grow.
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            // The separator is always written. Base text "X" and extension text "Y" give "X,Y",
            // and an empty extension text gives "X,".
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            // The base fills the common position fields first; this override only adds the
            // extension.
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            // A null ExtendPosData leaves BaseData as it was before the call, which on a
            // default-constructed instance is still null.
            if (PosData.ExtendPosData != null)
            {
                // The cast throws InvalidCastException when the struct carries another extension
                // type, for example one set by a different class's DataToStruct.
                BaseData = (TU1EPA_ExtendPosData_BackDistance)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // BinaryWriter.Write(byte[]) writes raw bytes with no length prefix, so the output is
            // a plain concatenation. A 30-byte base block and an 8-byte extension give 38 bytes,
            // with the extension starting at offset 30.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            // ToArray returns the whole stream contents, whatever the current position is.
            return streamData.ToArray();
        }


    }
    /// <summary>
    /// Same layout as the back-distance message, with a TU1EPA_ExtendPosData_BarCode record
    /// following the GPS fields.
    /// </summary>
    public class TU1EPA_PositionMsg_BarCode : TU1EPA_PositionMsg_GPS
    {
        /// <summary>
        /// Null until parsing or an Import carrying an extension; the text and binary outputs
        /// dereference it.
        /// </summary>
        private TU1EPA_ExtendPosData_BarCode BaseData;

        public TU1EPA_PositionMsg_BarCode()
        {

        }

        public TU1EPA_PositionMsg_BarCode(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            // Dispatches to the override below, so the GPS fields and the bar-code record are both
            // read before the constructor returns.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // Must stay ahead of the extension construction: the base may replace bodyData through
            // the ref, and the bar-code record is read from whatever array remains.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_BarCode(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            // Output reads as the base fields, one comma, then the bar-code fields.
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            // Without an extension in the struct, the bar-code record already held is kept.
            if (PosData.ExtendPosData != null)
            {
                // Throws InvalidCastException if the struct's extension is not a bar-code record.
                BaseData = (TU1EPA_ExtendPosData_BarCode)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // Base bytes are written before the bar-code bytes, matching the order paser reads
            // them.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message whose extension is a TU1EPA_ExtendPosData_EngineAlert record.
    /// </summary>
    public class TU1EPA_PositionMsg_EngineAlert : TU1EPA_PositionMsg_GPS
    {
        /// <summary>
        /// Set by paser or Import; read by all three output methods.
        /// </summary>
        private TU1EPA_ExtendPosData_EngineAlert BaseData;

        public TU1EPA_PositionMsg_EngineAlert()
        {

        }

        public TU1EPA_PositionMsg_EngineAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // Base parsing comes first so that the engine-alert record is built from the body left
            // after the GPS part.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_EngineAlert(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            // A single comma separates the base text from the engine-alert text, even when either
            // side is empty.
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            // A null extension leaves the current engine-alert record unchanged.
            if (PosData.ExtendPosData != null)
            {
                // Only an engine-alert extension passes this cast; any other type raises
                // InvalidCastException.
                BaseData = (TU1EPA_ExtendPosData_EngineAlert)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // Writing the base block first keeps the byte layout in the order paser reads it.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_SpeedAlert record after the GPS fields.
    /// </summary>
    public class TU1EPA_PositionMsg_SpeedAlert : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_SpeedAlert BaseData;

        public TU1EPA_PositionMsg_SpeedAlert()
        {

        }

        public TU1EPA_PositionMsg_SpeedAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            // Runs the override below, so a constructed instance already holds both parts.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // bodyData is handed over by ref; the speed-alert constructor on the next line sees
            // the array as the base left it.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_SpeedAlert(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            // The struct from the base gets the speed-alert record placed in its ExtendPosData
            // slot.
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // The struct must carry a speed-alert extension here, otherwise the cast throws.
                BaseData = (TU1EPA_ExtendPosData_SpeedAlert)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // The result is the base bytes followed directly by the speed-alert bytes, with no
            // separator or length between them.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_PowerAlert record as its extension.
    /// </summary>
    public class TU1EPA_PositionMsg_PowerAlert : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_PowerAlert BaseData;

        public TU1EPA_PositionMsg_PowerAlert()
        {

        }

        public TU1EPA_PositionMsg_PowerAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // Base first, then the power-alert record from the same, possibly replaced, body
            // array.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_PowerAlert(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            // The comma lets the base fields and the power-alert fields read as one
            // comma-separated line.
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            // Skipping a null extension means Import alone cannot clear an existing power-alert
            // record.
            if (PosData.ExtendPosData != null)
            {
                BaseData = (TU1EPA_ExtendPosData_PowerAlert)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // Concatenation order: GPS block, then power-alert block.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_ImpactDetectedAlert record after the GPS
    /// fields.
    /// </summary>
    public class TU1EPA_PositionMsg_ImpactDetectedAlert : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_ImpactDetectedAlert BaseData;

        public TU1EPA_PositionMsg_ImpactDetectedAlert()
        {

        }

        public TU1EPA_PositionMsg_ImpactDetectedAlert(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            // Parses immediately through the virtual override; the parameterless constructor skips
            // this step.
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The impact record is built only after the base has taken its part of bodyData.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_ImpactDetectedAlert(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            // Only the extension slot is set here; the base override has already filled the other
            // fields.
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // A struct whose extension is not an impact record makes this cast throw.
                BaseData = (TU1EPA_ExtendPosData_ImpactDetectedAlert)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // With a 30-byte base block and a 12-byte impact block, the result is 42 bytes, and
            // the impact data starts at offset 30.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message carrying a TU1EPA_ExtendPosData_Idle record.
    /// </summary>
    public class TU1EPA_PositionMsg_Idle : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_Idle BaseData;

        public TU1EPA_PositionMsg_Idle()
        {

        }

        public TU1EPA_PositionMsg_Idle(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The order matters: the idle record is read from the body after the base call, which
            // may have replaced it through the ref.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_Idle(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            // The base struct comes back with the idle record attached as its extension.
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }

        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            // A struct without an extension leaves the idle record as it was.
            if (PosData.ExtendPosData != null)
            {
                // InvalidCastException results if the extension is of another type.
                BaseData = (TU1EPA_ExtendPosData_Idle)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // Base bytes precede the idle bytes, the same order paser consumes them.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message whose extension type is TU1EPA_ExtendPosData_J1979.
    /// </summary>
    public class TU1EPA_PositionMsg_J1979 : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_J1979 BaseData;

        public TU1EPA_PositionMsg_J1979()
        {

        }

        public TU1EPA_PositionMsg_J1979(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The J1979 record is constructed from the body only after the GPS part is parsed.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_J1979(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            // The J1979 text follows the base text after one comma.
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            // Null extension: the J1979 record on hand stays.
            if (PosData.ExtendPosData != null)
            {
                // Requires a J1979 extension in the struct; other types fail the cast.
                BaseData = (TU1EPA_ExtendPosData_J1979)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // Plain concatenation of base bytes and J1979 bytes, without a length prefix.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_J1939_301 record; the following 302 to 305
    /// classes repeat this shape with their own record types.
    /// </summary>
    public class TU1EPA_PositionMsg_J1939_301 : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_J1939_301 BaseData;

        public TU1EPA_PositionMsg_J1939_301()
        {

        }

        public TU1EPA_PositionMsg_J1939_301(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The base reads its part before the 301 record is built from the same ref body.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_J1939_301(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            // Keeps the existing 301 record when the struct has no extension.
            if (PosData.ExtendPosData != null)
            {
                // The cast succeeds only for a 301 record; a 302 to 305 record placed there
                // throws.
                BaseData = (TU1EPA_ExtendPosData_J1939_301)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // Output is the base block followed by the 301 block.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_J1939_302 record after the GPS fields.
    /// </summary>
    public class TU1EPA_PositionMsg_J1939_302 : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_J1939_302 BaseData;

        public TU1EPA_PositionMsg_J1939_302()
        {

        }

        public TU1EPA_PositionMsg_J1939_302(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The 302 record is parsed from the body as the base leaves it.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_J1939_302(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Only a 302 extension is accepted; any other type, including the neighbouring
                // J1939 records, throws.
                BaseData = (TU1EPA_ExtendPosData_J1939_302)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }
    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_J1939_303 record.
    /// </summary>
    public class TU1EPA_PositionMsg_J1939_303 : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_J1939_303 BaseData;

        public TU1EPA_PositionMsg_J1939_303()
        {

        }

        public TU1EPA_PositionMsg_J1939_303(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The order is base, then the 303 record, matching the byte order GetBinary produces.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_J1939_303(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // A non-null extension must be a 303 record for this cast to succeed.
                BaseData = (TU1EPA_ExtendPosData_J1939_303)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }
    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_J1939_304 record.
    /// </summary>
    public class TU1EPA_PositionMsg_J1939_304 : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_J1939_304 BaseData;

        public TU1EPA_PositionMsg_J1939_304()
        {

        }

        public TU1EPA_PositionMsg_J1939_304(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The GPS fields are parsed first; the 304 record follows from the same body
            // reference.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_J1939_304(msginfo, bodyData);

        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Casts the imported extension to the 304 record, and throws if it is of another
                // type.
                BaseData = (TU1EPA_ExtendPosData_J1939_304)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }
    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_J1939_305 record.
    /// </summary>
    public class TU1EPA_PositionMsg_J1939_305 : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_J1939_305 BaseData;

        public TU1EPA_PositionMsg_J1939_305()
        {

        }

        public TU1EPA_PositionMsg_J1939_305(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The 305 record is read only after the base has run, using the body array left in
            // bodyData.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_J1939_305(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());
            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;

            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Requires a 305 record whenever the struct carries an extension.
                BaseData = (TU1EPA_ExtendPosData_J1939_305)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }

    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_OBDRPM record; the OBD classes below follow the
    /// same pattern with their own record types.
    /// </summary>
    public class TU1EPA_PositionMsg_OBDRPM : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_OBDRPM BaseData;

        public TU1EPA_PositionMsg_OBDRPM()
        {

        }

        public TU1EPA_PositionMsg_OBDRPM(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The base goes first, then the OBDRPM record from the remaining body.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_OBDRPM(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Only an OBDRPM extension passes; a null one keeps the current record.
                BaseData = (TU1EPA_ExtendPosData_OBDRPM)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            // The OBDRPM bytes go straight after the base bytes.
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }
    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_OBDECT record.
    /// </summary>
    public class TU1EPA_PositionMsg_OBDECT : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_OBDECT BaseData;

        public TU1EPA_PositionMsg_OBDECT()
        {

        }

        public TU1EPA_PositionMsg_OBDECT(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The OBDECT record is built after the base parse, from the body the base leaves.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_OBDECT(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Throws InvalidCastException for any non-OBDECT extension.
                BaseData = (TU1EPA_ExtendPosData_OBDECT)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }
    }


    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_OBDPDL record.
    /// </summary>
    public class TU1EPA_PositionMsg_OBDPDL : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_OBDPDL BaseData;

        public TU1EPA_PositionMsg_OBDPDL()
        {

        }

        public TU1EPA_PositionMsg_OBDPDL(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // Base parsing precedes the OBDPDL record, which reads the body as the base leaves it.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_OBDPDL(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Accepts only an OBDPDL extension from the struct.
                BaseData = (TU1EPA_ExtendPosData_OBDPDL)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }
    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_OBDLFL record.
    /// </summary>
    public class TU1EPA_PositionMsg_OBDLFL : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_OBDLFL BaseData;

        public TU1EPA_PositionMsg_OBDLFL()
        {

        }

        public TU1EPA_PositionMsg_OBDLFL(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The OBDLFL record is constructed once the GPS part has been parsed.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_OBDLFL(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // A mismatched extension type makes this cast throw.
                BaseData = (TU1EPA_ExtendPosData_OBDLFL)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }
    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_OBDAFE record.
    /// </summary>
    public class TU1EPA_PositionMsg_OBDAFE : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_OBDAFE BaseData;

        public TU1EPA_PositionMsg_OBDAFE()
        {

        }

        public TU1EPA_PositionMsg_OBDAFE(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // Base first, so the OBDAFE constructor sees the body after the GPS part is handled.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_OBDAFE(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }
        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // Keeps the old OBDAFE record on a null extension, and throws on a wrong type.
                BaseData = (TU1EPA_ExtendPosData_OBDAFE)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }


    }
    /// <summary>
    /// Position message with a TU1EPA_ExtendPosData_OBDTFU record.
    /// </summary>
    public class TU1EPA_PositionMsg_OBDTFU : TU1EPA_PositionMsg_GPS
    {
        private TU1EPA_ExtendPosData_OBDTFU BaseData;

        public TU1EPA_PositionMsg_OBDTFU()
        {

        }

        public TU1EPA_PositionMsg_OBDTFU(TU1EPA_MsgInfo msginfo, byte[] bodyData)
        {
            paser(msginfo, ref bodyData);
        }

        protected override void paser(TU1EPA_MsgInfo msginfo, ref byte[] bodyData)
        {

            // The OBDTFU record is parsed after the base, from the same ref body.
            base.paser(msginfo, ref bodyData);
            BaseData = new TU1EPA_ExtendPosData_OBDTFU(msginfo, bodyData);
        }

        public override string DataToString()
        {
            StringBuilder strdata = new StringBuilder(256);
            strdata.Append(base.DataToString());
            strdata.Append(",");
            strdata.Append(BaseData.DataToString());

            return strdata.ToString();
        }

        public override SU1EPA_PositionMsg DataToStruct()
        {
            SU1EPA_PositionMsg positionData = base.DataToStruct();
            positionData.ExtendPosData = BaseData;
            return positionData;
        }

        public override void Import(SU1EPA_PositionMsg PosData)
        {
            base.Import(PosData);
            if (PosData.ExtendPosData != null)
            {
                // The cast requires an OBDTFU extension; a null one leaves BaseData untouched.
                BaseData = (TU1EPA_ExtendPosData_OBDTFU)PosData.ExtendPosData;
            }
        }

        public override byte[] GetBinary()
        {
            MemoryStream streamData = new MemoryStream();
            BinaryWriter binwriter = new BinaryWriter(streamData);
            binwriter.Write(base.GetBinary());
            // The OBDTFU bytes are appended after the base bytes, giving base-then-extension
            // layout like every class here.
            binwriter.Write(BaseData.GetBinary());
            return streamData.ToArray();
        }
    }
    #endregion
}
