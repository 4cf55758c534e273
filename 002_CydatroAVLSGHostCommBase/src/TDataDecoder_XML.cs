namespace Cydatro.AVLS.GHost.CommBase
{
    #region using

    using System;
    using System.IO;
    using System.Xml.Serialization;
    #endregion using

    /// <summary>
    /// Decode for DataStruct_XML
    /// </summary>
    public class TDataDecoder_XML : TDataDecoder
    {
        private XmlSerializer Fserializer = null;

        /// <summary>
        /// Constructor for TDataDecoder_XML
        /// </summary>
        public TDataDecoder_XML(Type[] SerialTypes)
        {
            FDataStructType = EDataStructType.XML;
            Fserializer = new XmlSerializer(typeof(TDataStruct_S1), SerialTypes);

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
        public TDataStruct_S1 Parser(byte[] data)
        {
            using (MemoryStream m = new MemoryStream(data))
            {
                TDataStruct_S1 tempVar = (TDataStruct_S1)(Fserializer.Deserialize(m));
                return tempVar;
            }
        }

        /// <summary>
        /// Import TDataStruct as byte[]
        /// </summary>
        /// <param name="data">byte[]</param>
        public override void ImportData(byte[] data)
        {
            FSourceData = Parser(data);
        }
    }
}
