namespace Cydatro.AVLS.GHost.CommBase
{
    //  1.ST (2 bytes for title) = "ST".
    //  2.Code (1 byte for message encoding) = Type = 1 Byte (0x01).
    //  3.ID (2 bytes) = 0x0001-0xffff
    //  4.SubID (2 bytes for sub unit) ID.
    //  5.Data Length (4 byte)     Length of data for the compression
    //  6.Data (variable length)    Data compression = GZip.

    using System.IO;

    /// <summary>
    /// Encode for DataStruct_S1
    /// </summary>
    public class TDataEncoder_S1 : TDataEncoder
    {
        /// <summary>
        /// Constructor for TDataEncoder_S1
        /// </summary>
        public TDataEncoder_S1()
        {
            FDataStructType = EDataStructType.S1;
        }

        /// <summary>
        /// Constructor for TDataEncoder_S1
        /// </summary>
        /// <param name="data">TDataStruct_S1</param>
        public TDataEncoder_S1(TDataStruct_S1 data)
        {
            FSourceData = data;
            FDataStructType = EDataStructType.S1;
        }

        /// <summary>
        /// Parse TDataStruct_S1 packet and produce byte[]
        /// </summary>
        /// <param name="data">TDataStruct_S1</param>
        /// <returns>byte[]</returns>
        public static byte[] Parser(TDataStruct_S1 data)
        {
            TDataStruct_S1 tempVar = data;
            MemoryStream m = new MemoryStream();
            BinaryWriter sw = new BinaryWriter(m);
            try
            {
                sw.Write(tempVar.FTitle);
                sw.Write(tempVar.FCodeType);
                sw.Write(tempVar.FID);
                sw.Write(tempVar.FSubID);
                byte[] bData = TDatacoder.Serialize(tempVar.FSourceData);

                // Do compression  
                byte[] bCompressData = Cydatro.AVLS.GHost.Utility.Encryption.TEncryption.DataCompress(ref bData);

                sw.Write(bCompressData.Length);
                sw.Write(bCompressData);
                return m.ToArray();
            }
            finally
            {
                sw.Close();
                m.Close();
            }

        }

        /// <summary>
        /// Export TDataStruct_S1 to byte[]
        /// </summary>
        /// <returns>byte[]</returns>
        public override byte[] Export()
        {
            return Parser(((TDataStruct_S1)(FSourceData)));
        }

        /// <summary>
        /// Import TDataStruct_S1
        /// </summary>
        /// <param name="data">TDataStruct</param>
        public override void ImportData(TDataStruct data)
        {
            if (data is TDataStruct_S1)
            {
                FSourceData = data;
            }
        }
    }
}
