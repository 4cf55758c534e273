using System;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.CommBase
{
	public abstract class TDatacoder
	{
		protected TDataStruct FSourceData = null;
		protected EDataStructType FDataStructType = EDataStructType.none;
		public TDataStruct SourceData {
			get {
				return FSourceData;
			}
		}
		
		public EDataStructType DataStructType {
			get {
				return FDataStructType;
			}
		}
		
		public static byte[] Serialize(SSerialContainer data)
		{
			using(MemoryStream mem = new MemoryStream()) {
				BinaryFormatter formatter = new BinaryFormatter();
				//avoid System.Runtime.Serialization.SerializationException: Binary stream '6' does not contain a valid BinaryHeader. Possible causes are invalid stream or object version change between serialization and deserialization.
				formatter.AssemblyFormat = FormatterAssemblyStyle.Simple;
				formatter.Serialize(mem, data);
				byte[] ret = mem.ToArray();
				return ret;
			}
		}
		
		public static SSerialContainer UnSerialize(byte[] data, Type[] SerialTypes = null)
		{
			using(MemoryStream mem = new MemoryStream(data)) {
				BinaryFormatter formatter = new BinaryFormatter();
				formatter.AssemblyFormat = FormatterAssemblyStyle.Simple;
				// Only the container and the caller's types are made, as the XML coder allows.
				formatter.Binder = new TSerialTypeBinder(SerialTypes);
				
				SSerialContainer ret = (SSerialContainer)formatter.Deserialize(mem);
				return ret;
			}
		}

		/// <summary>
		/// Binds SSerialContainer and the listed types; any other type in the stream is refused.
		/// </summary>
		private class TSerialTypeBinder : SerializationBinder
		{
			private Type[] FSerialTypes;
			public TSerialTypeBinder(Type[] SerialTypes)
			{
				FSerialTypes = SerialTypes ?? new Type[0];
			}

			public override Type BindToType(string assemblyName, string typeName)
			{
				if (typeName == typeof(SSerialContainer).FullName)
					return typeof(SSerialContainer);
				foreach (Type t in FSerialTypes)
					if (t.FullName == typeName)
						return t;
				throw new SerializationException("Type not expected: " + typeName);
			}
		}
	}

	public abstract class TDataEncoder : TDatacoder
	{		
		public abstract byte[] Export();
		public abstract void ImportData(TDataStruct data);
		
		public static TDataEncoder GetInstance(EDataStructType StructType, Type[] SerialTypes) {
			switch(StructType){
				case EDataStructType.S1:return new TDataEncoder_S1();
				case EDataStructType.XML:return new TDataEncoder_XML(SerialTypes);
				default:return null;
			}
		}
	}
}
