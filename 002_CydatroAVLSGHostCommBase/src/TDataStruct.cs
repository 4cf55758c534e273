namespace Cydatro.AVLS.GHost.CommBase
{
    #region using

    using System;
    using System.Text;
    using System.Xml.Serialization;
    #endregion using

    /// <summary>
    /// Base class for container content
    /// </summary>
    public abstract class TDataStruct
    {
        /// <summary>
        /// for FSourceData
        /// </summary>
        public SSerialContainer FSourceData;
        /// <summary>
        /// for FDataStructType
        /// </summary>
        public EDataStructType FDataStructType = EDataStructType.none;
    }

    /// <summary>
    /// Basic Data Container with fixed 
    /// </summary>
    [XmlInclude(typeof(SSerialContainer))]
    [XmlRoot("TDataStruct", Namespace = "", IsNullable = false)]
    public class TDataStruct_S1 : TDataStruct
    {
        //  Basic Data Structure  
        //  SourceData      = Data in formatted Object (Class) for Communication
        //  S1 with byte[]
        //  1.ST (2 bytes for title) = "ST".
        //  2.Code (1 byte for message encoding) = Type = 1 Byte (0x01).
        //  3.ID (2 bytes) = 0x0001-0xffff (All subversion of this DataStruct will have the same ID)
        //  4.SubID (2 bytes for sub unit) ID. (All subversion of this DataStruct will have different SubID)
        //  5.Data (variable length)
        /// <summary>
        /// Constant for Struct_S1 = "ST"
        /// </summary>
        public const string Title = "ST";

        /// <summary>
        /// Title is 2 bytes  = 'S','T'
        /// </summary>
        public byte[] FTitle;

        /// <summary>
        /// Code Type is 1 byte :1 = common struct definition
        /// </summary>
        public byte FCodeType;

        /// <summary>
        /// ID is 2 bytes : S1 0x0001-0xffff
        /// </summary>
        public UInt16 FID;

        /// <summary>
        /// Sub ID is 2 bytes : S1 0x0000-0xffff
        /// </summary>
        public UInt16 FSubID;

        /// <summary>
        /// Constructor for TDataStruct_S1
        /// </summary>         
        public TDataStruct_S1()
        {
            FDataStructType = EDataStructType.S1;
        }

        /// <summary>
        /// Constructor for TDataStruct_S1 class
        /// </summary>
        /// <param name="aObj">Data object</param>      
        public TDataStruct_S1(object aObj, UInt16 ID, UInt16 SubID)
        {
            FTitle = System.Text.Encoding.ASCII.GetBytes(Title);
            FDataStructType = EDataStructType.S1;
            FCodeType = (byte)FDataStructType;
            SSerialContainer ser = default(SSerialContainer);
            ser.Data = aObj;
            FSourceData = ser;
            FID = ID;
            FSubID = SubID;
        }
    }
    //  End Class DataStruct_S1

}
