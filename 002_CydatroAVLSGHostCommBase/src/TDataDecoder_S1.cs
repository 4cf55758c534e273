namespace Cydatro.AVLS.GHost.CommBase
{
    //  1.ST (2 bytes for title) = "ST".
    //  2.Code (1 byte for message encoding) = Type = 1 Byte (0x01).
    //  3.ID (2 bytes) = 0x0001-0xffff
    //  4.SubID (2 bytes for sub unit) ID.
    //  5.Data Length (4 byte)     Length of data for the compression
    //  6.Data (variable length)    Data compression = GZip.

    #region using

    using System;
    using System.Text;
    using System.IO;
    #endregion using

    /// <summary>
    /// Decode for DataStruct_S1
    /// </summary>
    public class TDataDecoder_S1 : TDataDecoder
    {
        private Type[] FSerialTypes = null;

        /// <summary>
        /// Constructor for TDataDecoder_S1 
        /// </summary>
        public TDataDecoder_S1()
        {
            FDataStructType = EDataStructType.S1;
        }

        /// <summary>
        /// Constructor for TDataDecoder_S1 whose payloads may hold the given types
        /// </summary>
        public TDataDecoder_S1(Type[] SerialTypes)
            : this()
        {
            FSerialTypes = SerialTypes;
        }

        /// <summary>
        /// Constructor for TDataDecoder_S1
        /// </summary>
        /// <param name="data">byte[]</param>
        public TDataDecoder_S1(byte[] data)
        {
            FSourceData = TDataDecoder_S1.Parser(data);
            FDataStructType = EDataStructType.S1;
        }

        /// <summary>
        /// Export TDataStruct from TDataStruct_S1
        /// </summary>
        /// <returns>TDataStruct_S1</returns>
        public TDataStruct_S1 Export()
        {
            return ((TDataStruct_S1)(FSourceData));
        }

        /// <summary>
        /// Parse byte[] and produce TDataStruct_S1
        /// </summary>
        /// <param name="data">byte[]</param>
        /// <returns>TDataStruct_S1</returns>
        public static TDataStruct_S1 Parser(byte[] data, Type[] SerialTypes = null)
        {

            TDataStruct_S1 tempVar = new TDataStruct_S1();
            MemoryStream m = new MemoryStream(data);
            BinaryReader sr = new BinaryReader(m);
            try
            {
                //  1.ST (2 bytes for title) = "ST".
                //  2.Code (1 byte for message encoding) = Type = 1 Byte (0x01).
                //  3.ID (2 bytes) = 0x0001-0xffff
                //  4.SubID (2 bytes for sub unit) ID.
                //  5.Data Length (4 byte)     Length of data for the compression
                //  6.Data (variable length)    Data compression = GZip.
                tempVar.FTitle = sr.ReadBytes(2);

                byte[] ByteTitle = System.Text.Encoding.ASCII.GetBytes("ST");
                byte[] ByteData = tempVar.FTitle;
                if (!Cydatro.AVLS.GHost.Utility.ByteStr.TByteArray.CompareBytes(ref ByteTitle, ref ByteData))
                {
                    return null;
                }

                tempVar.FCodeType = sr.ReadByte();
                if (tempVar.FCodeType != 1)
                {
                    return null;
                }

                try
                {
                    tempVar.FID = sr.ReadUInt16();
                    tempVar.FSubID = sr.ReadUInt16();
                    Int32 DataLength = sr.ReadInt32();
                    // Do decompression  
                    byte[] tempData = sr.ReadBytes(DataLength);
                    tempVar.FSourceData = (SSerialContainer)TDatacoder.UnSerialize(Cydatro.AVLS.GHost.Utility.Encryption.TEncryption.DataRestore(ref tempData), SerialTypes);
                }
                catch (SystemException)
                {
                    return null;
                }
                return tempVar;
            }
            finally
            {
                sr.Close();
                m.Close();
            }
        }

        /// <summary>
        /// Import TDataStruct as byte[]
        /// </summary>
        /// <param name="data">byte[]</param>
        public override void ImportData(byte[] data)
        {
            FSourceData = TDataDecoder_S1.Parser(data, FSerialTypes);
        }
    }
}
