namespace Cydatro.AVLS.GHost.CommBase
{
    #region using

    using System;
    using System.IO;
    using System.Xml.Serialization;

    #endregion using

    /// <summary>
    /// Encode for DataStruct_XML
    /// </summary>
    public class TDataEncoder_XML : TDataEncoder
    {
        private XmlSerializer Fserializer;

        /// <summary>
        /// Constructor for TDataEncoder_XML
        /// </summary>
        public TDataEncoder_XML(Type[] SerialTypes)
        {
            FDataStructType = EDataStructType.XML;
            Fserializer = new XmlSerializer(typeof(TDataStruct_S1), SerialTypes);
        }

        /// <summary>
        /// Constructor for TDataEncoder_XML
        /// </summary>
        /// <param name="data">TDataStruct_S1</param>
        public TDataEncoder_XML(TDataStruct_S1 data, Type[] SerialTypes)
        {
            FSourceData = data;
            FDataStructType = EDataStructType.XML;
            Fserializer = new XmlSerializer(typeof(TDataStruct_S1), SerialTypes);
        }

        /// <summary>
        /// Parse TDataStruct_S1 packet and produce byte[]
        /// </summary>
        /// <param name="data">TDataStruct_S1</param>
        /// <returns>byte[]</returns>
        public byte[] Parser(TDataStruct_S1 data)
        {
            MemoryStream m = new MemoryStream();
            TextWriter sw = new StreamWriter(m);
            try
            {
                Fserializer.Serialize(sw, data);
                sw.Close();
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
