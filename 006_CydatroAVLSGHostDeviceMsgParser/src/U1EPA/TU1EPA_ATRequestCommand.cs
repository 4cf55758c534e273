/*
 * Builds a request-command object from raw device bytes. MakeATRequestCommand copies the bytes
 * into a 512-byte buffer and runs TByteArray.UInt16ConvertSequela on it. It then reads the text,
 * takes the key with GetCommandkey and lets TU1EPA_MsgParse.GetCommandType pick the subclass,
 * which receives the original bytes.
 */
using System;
using System.Collections.Generic;
using Cydatro.AVLS.GHost.Utility.ByteStr;

namespace Cydatro.AVLS.GHost.DeviceMsgParser.U1EPA
{
	public abstract class TU1EPA_ATRequestCommand : TBaseMsg
	{
		protected ECommandType FCommandType = ECommandType.none;
		public ECommandType CommandType
		{
			get { return FCommandType; }
			set{ FCommandType=value;}
		}
		public byte[]	Fmsg;
		protected UInt16 FDataLength;
		public TU1EPA_ATRequestCommand()
		{
		}

		/// <summary>
		/// Data must fit in 512 bytes. Returns null when the key maps to none of the four handled
		/// types.
		/// </summary>
		public static TU1EPA_ATRequestCommand MakeATRequestCommand(TU1EPA_MsgInfo msginfo, byte[] data)
		{
			byte[] whole=new byte[512];
			data.CopyTo(whole,0);
			TByteArray.UInt16ConvertSequela(ref whole);
			string wholestr=TByteArray.ConvertToString(whole);

			string cmdkey = GetCommandkey(wholestr);
			// 根据Message的头来判断构建的类型
			switch (TU1EPA_MsgParse.GetCommandType(cmdkey))
			{
				case ECommandType.U1EPA_ModemID:
					return new TU1EPA_ATRequestCommand_ModemID(msginfo,data);
				case ECommandType.U1EPA_Getpds:
					return new TU1EPA_ATRequestCommand_Getpds(msginfo,data);
				case ECommandType.U1EPA_PDSR:
					return new TU1EPA_ATRequestCommand_PDSR(msginfo,data);
				case ECommandType.U1EPA_HeartBeat:
					return new TU1EPA_ATRequestCommand_HB(msginfo,data);
				default :
					break;
			}
			return null;
		}

		/// <summary>
		/// Expects '$' at index 2. The key runs from index 3 up to '=' or to the end, so "xx$ABC=1"
		/// and "xx$ABC" both give "ABC"; anything else gives "".
		/// </summary>
		public static string GetCommandkey(string data)
		{
			string command="";
			if (data[2] == '$')
			{
				int pos = data.IndexOf("=");
				if (pos > 2)
				{
					command = data.Substring(3, pos - 3);
					return command;
				}
				else if (data.Length>3)
				{
					command = data.Substring(3, data.Length - 3);
					return command;
				}
			}
			return "";

		}
		public static List<string> GetCommandValue(string data)
		{
			string command="";
			int pos = data.IndexOf("=");
			
			// Without '=', IndexOf gives -1, pos becomes 0 and the whole string is split.
			pos+=1;
			command = data.Substring(pos, data.Length - pos);
		
			return TByteArray.divideSring(command,",");
		}

	}
}
