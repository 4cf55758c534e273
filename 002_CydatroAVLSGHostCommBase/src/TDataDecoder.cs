namespace Cydatro.AVLS.GHost.CommBase
{
    #region using

    using System;
    #endregion using

    /// <summary>
    /// Base class for container content
    /// </summary>
    public abstract class TDataDecoder : TDatacoder
    {
        /// <summary>
        /// Initial for TDataDecoder :Abstract method
        /// </summary>
        protected TDataDecoder()
            : base()
        {
        }

        /// <summary>
        /// Get instance for decoder by DataStructType
        /// </summary>
        /// <param name="StructType">EDataStructType</param>
        /// <returns>TDataDecoder</returns>
        public static TDataDecoder GetInstance(EDataStructType StructType, Type[] SerialTypes)
        {
            switch (StructType)
            {
                case EDataStructType.S1:
                    return new TDataDecoder_S1(SerialTypes);
                case EDataStructType.XML:
                    return new TDataDecoder_XML(SerialTypes);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Import TDataStruct from byte[] :Overrideable method
        /// </summary>
        /// <param name="data">byte[]</param>
        public abstract void ImportData(byte[] data);
    }
}
