/*
 * Provides byte-array and string helpers for reading and building binary messages, plus
 * phone-number matching and two ways to wait for work to finish. The ...Convert methods each read
 * one value from the front of a buffer and return, through ref, a new array holding only the
 * unread bytes, so successive calls walk a message field by field. The ...Sequela readers reverse
 * the bytes for most-significant-first fields, and GetBytesSequela builds such fields.
 * divideStringBin works with CopyBytes and CompareBytes to split a stream at a delimiter and hands
 * back the unfinished tail for the next call. TSmartTask polls an ICheck on a timer until it
 * reports done or time runs out, while TWaitForTask runs a TDoTask on a thread and blocks until
 * its finish event or a timeout.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.IO;

namespace Cydatro.AVLS.GHost.Utility.ByteStr
{
	public static class TByteArray
	{
		public enum EFilterMode{ All, Head, Tail, HeadAndTail, Text, Space, Code1, OnlyNumberAndLetter, RemoveCtrlChars, fmNull, FilterOut, normal, TAF_FilterAll, TAF_FilterSALT };

		#region

		/// <summary>
		/// Reads a two-byte value most significant byte first by swapping the bytes before
		/// BitConverter. On a little-endian host {0x01,0x02,0x03} gives 0x0102 = 258 and Value
		/// becomes {0x03}. With fewer than two bytes it returns 0 and leaves Value untouched, so a
		/// zero result alone does not show whether anything was consumed.
		/// </summary>
		public static Int16 Int16ConvertSequela(ref byte[] Value)
		{
			if (Value.Length >= 2)
			{
				byte[] temp = new byte[2];

				temp[1] = Value[0];
				temp[0] = Value[1];

				// Value is replaced by a new array of the remaining bytes rather than shifted in
				// place; other references to the old array still see the full buffer.
				byte[] ResidueBuffer = new byte[Value.Length - 2];
				Array.Copy(Value, 2, ResidueBuffer, 0, ResidueBuffer.Length);
				Value = ResidueBuffer;
				return BitConverter.ToInt16(temp, 0);
			}
			else
				return 0;
		}

		/// <summary>
		/// Same as Int16ConvertSequela but unsigned: {0xFF,0xFE} gives 65534 rather than -2 on a
		/// little-endian host.
		/// </summary>
		public static UInt16 UInt16ConvertSequela(ref byte[] Value)
		{
			if (Value.Length >= 2)
			{
				byte[] temp = new byte[2];

				temp[1] = Value[0];

				temp[0] = Value[1];

				byte[] ResidueBuffer = new byte[Value.Length - 2];

				Array.Copy(Value, 2, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return BitConverter.ToUInt16(temp, 0);
			}

			else

				return 0;
		}

		/// <summary>
		/// Reads three bytes as a 24-bit value into an Int32 whose top byte is zero, so the result
		/// is never negative. {0x01,0x02,0x03} gives 0x010203 = 66051, and {0xFF,0xFF,0xFF} gives
		/// 16777215. Needs at least three bytes, otherwise it returns 0 with Value unchanged.
		/// </summary>
		public static Int32 Int24ConvertSequela(ref byte[] Value)
		{
			if (Value.Length >= 3)
			{
				byte[] temp = new byte[4];		//指定長度為4個取不足補0

				temp[0] = Value[2];				//因Int32為以Big Endian儲存
				temp[1] = Value[1];

				temp[2] = Value[0];
				temp[3] = 0x00;					//補0

				byte[] ResidueBuffer = new byte[Value.Length - 3];

				Array.Copy(Value, 3, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return BitConverter.ToInt32(temp, 0);
			}

			else

				return 0;
		}


		/// <summary>
		/// Reads four bytes most significant first on a little-endian host: {0x00,0x00,0x01,0x00}
		/// gives 256. The bytes are reversed into temp because BitConverter reads host order.
		/// </summary>
		public static UInt32 UInt32ConvertSequela(ref byte[] Value)
		{



			if (Value.Length >= 4)


			{

				byte[] temp = new byte[4];

				temp[0] = Value[3];

				temp[1] = Value[2];

				temp[2] = Value[1];

				temp[3] = Value[0];

				byte[] ResidueBuffer = new byte[Value.Length - 4];

				Array.Copy(Value, 4, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return BitConverter.ToUInt32(temp, 0);
			}

			else

				return 0;
		}

		/// <summary>
		/// Signed counterpart: {0xFF,0xFF,0xFF,0xFE} gives -2, where UInt32ConvertSequela would
		/// give 4294967294.
		/// </summary>
		public static Int32 Int32ConvertSequela(ref byte[] Value)
		{
			if (Value.Length >= 4)
			{
				byte[] temp = new byte[4];

				temp[0] = Value[3];

				temp[1] = Value[2];

				temp[2] = Value[1];

				temp[3] = Value[0];

				byte[] ResidueBuffer = new byte[Value.Length - 4];

				Array.Copy(Value, 4, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return BitConverter.ToInt32(temp, 0);
			}

			else

				return 0;
		}


		/// <summary>
		/// Eight-byte version; all eight bytes are reversed, so Value[0] becomes the most
		/// significant byte on a little-endian host.
		/// </summary>
		public static UInt64 UInt64ConvertSequela(ref byte[] Value)
		{
			if (Value.Length >= 8)
			{
				byte[] temp = new byte[8];

				temp[0] = Value[7];

				temp[1] = Value[6];

				temp[2] = Value[5];

				temp[3] = Value[4];

				temp[4] = Value[3];

				temp[5] = Value[2];

				temp[6] = Value[1];

				temp[7] = Value[0];

				byte[] ResidueBuffer = new byte[Value.Length - 8];

				Array.Copy(Value, 8, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return BitConverter.ToUInt64(temp, 0);
			}

			else

				return 0;

		}

		/// <summary>
		/// Reinterprets the first byte as signed, so 0xFF gives -1 and 0x80 gives -128; the cast
		/// keeps the bit pattern.
		/// </summary>
		public static SByte SbyteConvert(ref byte[] Value)
		{
			if (Value.Length >= 1)
			{
				sbyte temp = (sbyte)Value[0];

				byte[] ResidueBuffer = new byte[Value.Length - 1];

				Array.Copy(Value, 1, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return temp;
			}

			else

				return 0;
		}

		/// <summary>
		/// Unlike the Sequela readers, the plain ...Convert methods pass the bytes to BitConverter
		/// unchanged, so they read host order. On a little-endian host {0x01,0x02} gives 0x0201 =
		/// 513 here.
		/// </summary>
		public static Int16 Int16Convert(ref byte[] Value)
		{
			if (Value.Length >= 2)
			{
				Int16 temp = (Int16)BitConverter.ToInt16(Value, 0);

				byte[] ResidueBuffer = new byte[Value.Length - 2];

				Array.Copy(Value, 2, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return temp;
			}

			else

				return 0;
		}

		public static UInt16 UInt16Convert(ref byte[] Value)
		{
			if (Value.Length >= 2)
			{
				UInt16 temp = (UInt16)BitConverter.ToUInt16(Value, 0);

				byte[] ResidueBuffer = new byte[Value.Length - 2];

				Array.Copy(Value, 2, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return temp;
			}

			else

				return 0;
		}

		public static UInt32 UInt32Convert(ref byte[] Value)
		{
			if (Value.Length >= 4)
			{
				UInt32 temp = (UInt32)BitConverter.ToUInt32(Value, 0);

				byte[] ResidueBuffer = new byte[Value.Length - 4];

				Array.Copy(Value, 4, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return temp;
			}

			else

				return 0;
		}

		public static Int32 Int32Convert(ref byte[] Value)
		{
			if (Value.Length >= 4)
			{
				Int32 temp = (Int32)BitConverter.ToInt32(Value, 0);

				byte[] ResidueBuffer = new byte[Value.Length - 4];

				Array.Copy(Value, 4, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return temp;
			}

			else

				return 0;
		}

		/// <summary>
		/// Eight bytes are required; a seven-byte buffer returns 0 and is not consumed.
		/// </summary>
		public static UInt64 UInt64Convert(ref byte[] Value)
		{

			if (Value.Length >= 8)
			{
				UInt64 temp = (UInt64)BitConverter.ToUInt64(Value, 0);

				byte[] ResidueBuffer = new byte[Value.Length - 8];

				Array.Copy(Value, 8, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return temp;
			}

			else

				return 0;

		}

		/// <summary>
		/// Returns 0x00 for an empty buffer, which is the same as a real zero byte, so check
		/// Value.Length beforehand to tell the two apart.
		/// </summary>
		public static Byte ByteConvert(ref byte[] Value)
		{
			if (Value.Length >= 1)
			{
				Byte temp = Value[0];

				byte[] ResidueBuffer = new byte[Value.Length - 1];

				Array.Copy(Value, 1, ResidueBuffer, 0, ResidueBuffer.Length);

				Value = ResidueBuffer;

				return temp;
			}

			else

				return 0x00;
		}
		#endregion

		#region
		/// <summary>
		/// Overwrites rather than inserts. The MemoryStream wraps Value itself with a fixed
		/// capacity, so the write at pos changes Value's bytes in place, and a write running past
		/// the end throws. BinaryWriter writes the int little-endian: 0x01020304 at pos 2 of an
		/// eight-byte zero array puts 04 03 02 01 into indices 2 to 5. ms.ToArray then returns a
		/// new array of the same length, which replaces Value.
		/// </summary>
		public static void InsertBytes(int source, int pos, ref byte[] Value)

		{
			MemoryStream ms = new MemoryStream(Value);

			BinaryWriter bw = new BinaryWriter(ms);

			try
			{
				bw.Seek(pos, SeekOrigin.Begin);

				bw.Write(source);

				Value = ms.ToArray();
			}

			finally
			{

				bw.Close();

				ms.Close();

			}

		}


		/// <summary>
		/// Writes one byte at pos; pos must be less than Value.Length for the write to fit.
		/// </summary>
		public static void InsertBytes(Byte source, int pos, ref byte[] Value)

		{
			MemoryStream ms = new MemoryStream(Value);

			BinaryWriter bw = new BinaryWriter(ms);

			try
			{
				bw.Seek(pos, SeekOrigin.Begin);

				bw.Write(source);

				Value = ms.ToArray();
			}

			finally
			{

				bw.Close();

				ms.Close();
			}
		}

		/// <summary>
		/// Writes four bytes little-endian, the same layout as the int overload but unsigned.
		/// </summary>
		public static void InsertBytes(UInt32 source, int pos, ref byte[] Value)
		{
			MemoryStream ms = new MemoryStream(Value);

			BinaryWriter bw = new BinaryWriter(ms);

			try
			{
				bw.Seek(pos, SeekOrigin.Begin);

				bw.Write(source);

				Value = ms.ToArray();
			}

			finally
			{

				bw.Close();

				ms.Close();
			}
		}
		/// <summary>
		/// Copies source verbatim from pos, with no length prefix; pos + source.Length must not
		/// exceed Value.Length.
		/// </summary>
		public static void InsertBytes(byte[] source, int pos, ref byte[] Value)
		{
			MemoryStream ms = new MemoryStream(Value);

			BinaryWriter bw = new BinaryWriter(ms);

			try
			{
				bw.Seek(pos, SeekOrigin.Begin);

				bw.Write(source);

				Value = ms.ToArray();
			}

			finally
			{

				bw.Close();

				ms.Close();
			}
		}

		/// <summary>
		/// Returns up to length bytes from pos as a new array. ReadBytes stops at the end of the
		/// stream, so a range past the end yields a shorter array: pos 3 and length 4 on five bytes
		/// gives two bytes.
		/// </summary>
		public static byte[] GetBytes(byte[] Value, int pos, int length)
		{
			MemoryStream ms = new MemoryStream(Value);

			BinaryReader br = new BinaryReader(ms);

			try
			{
				Byte[] result = new byte[length];

				ms.Position = pos;

				result = br.ReadBytes(length);

				return result;

			}

			finally
			{

				br.Close();

				ms.Close();
			}

		}
		/// <summary>
		/// Removes the slice from pos to pos+length-1 out of Value and returns it. Value
		/// {1,2,3,4,5} with pos 1 and length 2 returns {2,3} and leaves Value as {1,4,5}. The
		/// returned part comes from ReadBytes and may be short at the end of the buffer, while the
		/// kept part is rebuilt byte by byte.
		/// </summary>
		public static byte[] CutBytes(ref byte[] Value, int pos, int length)
		{
			MemoryStream ms = new MemoryStream(Value);

			BinaryReader br = new BinaryReader(ms);

			try
			{
				Byte[] result = new byte[length];

				ms.Position = pos;

				result = br.ReadBytes(length);

				MemoryStream msTemp = new MemoryStream();

				BinaryWriter bwTemp = new BinaryWriter(msTemp);

				BinaryReader brTemp = new BinaryReader(msTemp);

				try
				{
					for (int i = 0; i < Value.Length; i++)
					{
						// Keeps an index only if it lies before pos or after the last cut index,
						// pos+length-1.
						if ((i < pos) || (i > pos + length - 1))
						{
							bwTemp.Write(Value[i]);
						}
					}

					// Rewinds so the reader sees every byte just written; without this, ReadBytes
					// would start at the end and return nothing.
					msTemp.Seek(0, SeekOrigin.Begin);

					Value = brTemp.ReadBytes((int)msTemp.Length);

					return result;

				}
				finally
				{
					brTemp.Close();

					bwTemp.Close();

					msTemp.Close();
				}
			}

			finally
			{

				br.Close();

				ms.Close();
			}

		}
		#endregion

		#region
		/// <summary>
		/// The GetBytesSequela overloads build most-significant-first bytes. BitConverter gives
		/// host order, and the reversal puts the high byte first on a little-endian host, the
		/// inverse of the matching ...ConvertSequela reader. 0x0102 as UInt16 becomes {0x01,0x02}.
		/// </summary>
		public static byte[] GetBytesSequela(UInt64 Value)
		{
			byte[] tempdata = BitConverter.GetBytes(Value);

			Array.Reverse(tempdata);

			return tempdata;
		}

		public static byte[] GetBytesSequela(Int32 Value)
		{
			byte[] tempdata = BitConverter.GetBytes(Value);

			Array.Reverse(tempdata);

			return tempdata;
		}

		public static byte[] GetBytesSequela(UInt32 Value)
		{
			byte[] tempdata = BitConverter.GetBytes(Value);

			Array.Reverse(tempdata);

			return tempdata;
		}

		public static byte[] GetBytesSequela(Int16 Value)
		{
			byte[] tempdata = BitConverter.GetBytes(Value);

			Array.Reverse(tempdata);

			return tempdata;
		}

		public static byte[] GetBytesSequela(UInt16 Value)
		{
			byte[] tempdata = BitConverter.GetBytes(Value);

			Array.Reverse(tempdata);

			return tempdata;
		}

		/// <summary>
		/// Takes the low three bytes of the little-endian BitConverter output and orders them most
		/// significant first, dropping the top byte. 0x010203 gives {0x01,0x02,0x03}, and
		/// 0x7F010203 gives the same. This is the inverse of Int24ConvertSequela for values 0 to
		/// 16777215 on a little-endian host.
		/// </summary>
		public static byte[] GetBytes24byteSequeal(Int32 Value)
		{
			byte[] tempbyte = BitConverter.GetBytes(Value);

			return new byte[3]{tempbyte[2],
			   					tempbyte[1],
			   					tempbyte[0]};
		}
		#endregion

		#region

		/// <summary>
		/// Decodes as ASCII, where bytes above 127 become '?', then strips every NUL. A zero-padded
		/// field {0x41,0x42,0,0} therefore reads as "AB".
		/// </summary>
		public static string ConvertToString(byte[] data)
		{
			string send = System.Text.Encoding.ASCII.GetString(data, 0, data.Length);
			
			send = send.Replace("\0", "");

			return send;
		}

		/// <summary>
		/// Characters outside ASCII are encoded as '?' (0x3F), one byte per character.
		/// </summary>
		public static byte[] ConvertToBytes(string data)
		{
			return System.Text.Encoding.ASCII.GetBytes(data);
		}
		 
		#endregion

		/// <summary>
		/// Returns a new array of exactly length bytes, with data at the front and zero bytes after
		/// it: {1,2} with length 4 gives {1,2,0,0}. data must not be longer than length, or the
		/// copy loop indexes past ret.
		/// </summary>
		public static byte[] FullSpace(byte[] data, int length)
		{
			int index;
			byte[] ret = new byte[length];

			for (index = 0; index < length; index++)
			{
				ret[index] = 0x00;
			}
			for (index = 0; index < data.Length; index++)
			{
				ret[index] = data[index];
			}
			return ret;
		}
		/// <summary>
		/// Compares byte by byte after checking the lengths; neither array is modified despite the
		/// ref parameters. divideStringBin uses it to test each window against the delimiter.
		/// </summary>
		public static bool CompareBytes(ref byte[] dataA, ref byte[] dataB)
		{
			if (dataA.Length == dataB.Length)
			{
				for (int i = 0; i < dataA.Length; i++)
				{
					if (dataA[i] != dataB[i])
					{
						return false;
					}
				}
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Shifts Value right by stBit and masks the low len bits, for len 1 to 7; any other len
		/// returns 0. For example, 180 (10110100) with stBit 2 and len 3 shifts to 45 (101101) and
		/// masks to 5.
		/// </summary>
		public static int GetBitFromValue(int Value, int stBit, int len)
		{
			int ret = 0;
			// The shift is arithmetic on int, so a negative Value brings in one-bits from the left
			// before masking.
			Value >>= stBit;
			switch (len)
			{
				case 1:
					ret = Value & 1;
					break;
				case 2:
					ret = Value & 3;
					break;
				case 3:
					ret = Value & 7;
					break;
				case 4:
					ret = Value & 0xF;
					break;
				case 5:
					ret = Value & 31;
					break;
				case 6:
					ret = Value & 63;
					break;
				case 7:
					ret = Value & 127;
					break;
			}

			return ret;
		}

		/// <summary>
		/// stBit is the bit value to store (0 or 1) and pos is the bit index 0 to 7; any other
		/// stBit or pos returns Value unchanged. Setting ORs in 1 &lt;&lt; pos, and clearing ANDs
		/// with a mask that has only bit pos cleared. For example, 0x0F with stBit 0 and pos 2
		/// gives 0x0B.
		/// </summary>
		public static byte SetBitToValue(byte Value, byte stBit, byte pos)
		{
			if (pos > 7) return Value;
			if ((stBit != 1) && (stBit != 0)) return Value;

			byte setbyte = 0;
			byte retByte = 0;

			if (stBit == 1)
			{
				setbyte = 1;
				setbyte <<= pos;
				retByte = (byte)(Value | setbyte);
				return retByte;
			}

			switch (pos)
			{
				case 0:
					retByte = (byte)((byte)Value & 0xFE);
					break;
				case 1:
					retByte = (byte)((byte)Value & 0xFD);
					break;
				case 2:
					retByte = (byte)((byte)Value & 0xFB);
					break;
				case 3:
					retByte = (byte)((byte)Value & 0xF7);
					break;
				case 4:
					retByte = (byte)((byte)Value & 0xEF);
					break;
				case 5:
					retByte = (byte)((byte)Value & 0xDF);
					break;
				case 6:
					retByte = (byte)((byte)Value & 0xBF);
					break;
				case 7:
					retByte = (byte)((byte)Value & 0x7F);
					break;
			}

			return retByte;
		}

		/// <summary>
		/// Maps 0 to 15 to one uppercase hex digit; any other value gives the empty string.
		/// ConverBytesToHex only passes nibbles, so it always gets a digit.
		/// </summary>
		public static string ConverNumToString(int Value)
		{
			string ret = "";

			switch (Value)
			{
				case 0:
					ret = "0";
					break;
				case 1:
					ret = "1";
					break;
				case 2:
					ret = "2";
					break;
				case 3:
					ret = "3";
					break;
				case 4:
					ret = "4";
					break;
				case 5:
					ret = "5";
					break;
				case 6:
					ret = "6";
					break;
				case 7:
					ret = "7";
					break;
				case 8:
					ret = "8";
					break;
				case 9:
					ret = "9";
					break;
				case 10:
					ret = "A";
					break;
				case 11:
					ret = "B";
					break;
				case 12:
					ret = "C";
					break;
				case 13:
					ret = "D";
					break;
				case 14:
					ret = "E";
					break;
				case 15:
					ret = "F";
					break;
				default:
					break;
			}

			return ret;
		}

		/// <summary>
		/// Inverse of the int overload: turns one hex character, upper- or lower-case, into 0 to
		/// 15, or returns -1 for anything else, including multi-character strings.
		/// </summary>
		public static int ConverNumToString(string Value)
		{
			int nRet = -1;
			// Upper-casing lets "a" to "f" match the cases below; ToUpper uses the current
			// culture.
			Value = Value.ToUpper();

			switch (Value)
			{
				case "0":
					nRet = 0;
					break;
				case "1":
					nRet = 1;
					break;
				case "2":
					nRet = 2;
					break;
				case "3":
					nRet = 3;
					break;
				case "4":
					nRet = 4;
					break;
				case "5":
					nRet = 5;
					break;
				case "6":
					nRet = 6;
					break;
				case "7":
					nRet = 7;
					break;
				case "8":
					nRet = 8;
					break;
				case "9":
					nRet = 9;
					break;
				case "A":
					nRet = 10;
					break;
				case "B":
					nRet = 11;
					break;
				case "C":
					nRet = 12;
					break;
				case "D":
					nRet = 13;
					break;
				case "E":
					nRet = 14;
					break;
				case "F":
					nRet = 15;
					break;
				default:
					break;
			}

			return nRet;
		}

		/// <summary>
		/// Consumes Value two characters at a time, high nibble then low nibble: "0A1f" gives
		/// {0x0A, 0x1F}. An odd final character is dropped because the loop stops when fewer than
		/// two remain. Value is a local copy here, so the caller's string is unchanged.
		/// </summary>
		public static byte[] ConverHexToBytes(string Value)
		{
			MemoryStream ms = new MemoryStream();

			BinaryWriter bw = new BinaryWriter(ms);

			try{

				while (Value.Length >= 2)
				{
					string temp = TByteArray.CutString(ref Value, 2);
					int Num1 = TByteArray.ConverNumToString(temp[0].ToString());

					Num1 <<= 4;

					int Num2 = TByteArray.ConverNumToString(temp[1].ToString());

					Num1 += Num2;

					Byte a = (Byte)(Num1);

					bw.Write(a);

				}

				return ms.ToArray();
			}
			finally
			{
				bw.Close();

				ms.Close();
			}
		}

		/// <summary>
		/// Writes each byte as two uppercase hex digits, high nibble first: {0x0A, 0xFF} gives
		/// "0AFF". An empty array gives the empty string.
		/// </summary>
		public static string ConverBytesToHex(byte[] Value)
		{
			string ret = "";
			byte a;
			int Num1, Num2;

			foreach (byte s in Value)
			{
				a = s;
				Num1 = (a & 0xF0) >> 4;
				ret += ConverNumToString(Num1);

				Num2 = a & 0x0F;
				ret += ConverNumToString(Num2);
			}

			return ret;
		} 

		/// <summary>
		/// Copies length bytes starting at index from, or returns null if that range runs past the
		/// end. With five source bytes, from 3 and length 2 copies indices 3 and 4, while from 3
		/// and length 3 returns null. divideStringBin relies on the null to treat the last few
		/// bytes as too short to hold a delimiter.
		/// </summary>
		public static byte[] CopyBytes(byte[] source, int from, int length)
		{
			int count = 0;
			byte[] result = new byte[length];

			int i = source.GetUpperBound(0);

			if (from + length - 1 <= source.GetUpperBound(0))
			{
				for (int s = from; s < from + length; s++)
				{
					result[count] = source[s];

					count++;
				}

				return result;
			}
			else
			{
				return null;
			}
		}

		/// <summary>
		/// Splits str at each occurrence of the byte sequence symbol. Text between delimiters goes
		/// into the returned list, and empty pieces from adjacent delimiters are skipped. The text
		/// after the last delimiter is not returned but written back into str, so a caller reading
		/// a stream can prepend the next chunk and call again. Example: "AB|CD|EF" with "|" returns
		/// ["AB","CD"] and leaves str as "EF". The text passes through ASCII, so non-ASCII
		/// characters come back as '?'.
		/// </summary>
		public static List<string> divideStringBin(ref string str, byte[] symbol)
		{
			int iSymbolLength = symbol.Length;
			byte[] peeker;

			MemoryStream ms = new MemoryStream();
			try
			{
				List<string> ArraysList = new List<string>();

				byte[] sourceArray = System.Text.Encoding.ASCII.GetBytes(str);

				for (int i = 0; i < sourceArray.Length; i++)
				{
					// Takes a window of symbol's length starting at i; null means fewer bytes
					// remain than the delimiter needs.
					peeker = CopyBytes(sourceArray, i, iSymbolLength);

					if (peeker != null)
					{
						if (CompareBytes(ref peeker, ref symbol))
						{
							if (ms.Length > 0)
							{
								string temp = System.Text.Encoding.ASCII.GetString(ms.ToArray());
								// A new stream starts the next piece; the old one held the bytes
								// just added to the list.
								ms = new MemoryStream();

								ArraysList.Add(temp);

							}

							// Skips the rest of the delimiter; the loop's own i++ then moves past
							// its last byte.
							i += iSymbolLength - 1;

						}
						else
						{
							ms.WriteByte(sourceArray[i]);
						}
					}
					else
					{
						ms.WriteByte(sourceArray[i]);
					}
				}

				str = System.Text.Encoding.ASCII.GetString(ms.ToArray());

				return ArraysList;
			}
			finally
			{
				ms.Close();
			}
		}

		/// <summary>
		/// Byte-array form of the splitter with the same rules. Pieces between delimiters are
		/// returned, empty ones are skipped, and the bytes after the last delimiter replace sour.
		/// {1,0xFF,2,3,0xFF,4} with {0xFF} returns {1} and {2,3} and leaves sour as {4}.
		/// </summary>
		public static List<byte[]> divideStringBin(ref byte[] sour, byte[] symbol)
		{
			int iSymbolLength = symbol.Length;
			byte[] peeker;

			MemoryStream ms = new MemoryStream();

			try
			{
				List<byte[]> ArraysList = new List<byte[]>();



				byte[] sourceArray = sour;

				for (int i = 0; i < sourceArray.Length; i++)
				{
					peeker = CopyBytes(sourceArray, i, iSymbolLength);

					if (peeker != null)
					{
						if (CompareBytes(ref peeker, ref symbol))
						{
							if (ms.Length > 0)
							{
								byte[] temp = ms.ToArray();
								ms = new MemoryStream();

								ArraysList.Add(temp);

							}

							i += iSymbolLength - 1;

						}
						else
						{
							ms.WriteByte(sourceArray[i]);
						}
					}
					else
					{
						ms.WriteByte(sourceArray[i]);
					}
				}

				sour = ms.ToArray();

				return ArraysList;
			}
			finally
			{
				ms.Close();
			}
		}

		/// <summary>
		/// Splits on symbol using a case-insensitive, current-culture search. Unlike
		/// divideStringBin, it keeps empty pieces and returns the tail as the last item. Traces:
		/// "a,b,,c" gives ["a","b","","c"], and "a," gives ["a",""].
		/// </summary>
		public static List<string> divideSring(string str, string symbol)
		{
			List<string> ArraysList = new List<string>();

			string Left = null;

			int strLocation = str.IndexOf(symbol, StringComparison.CurrentCultureIgnoreCase);

			while (strLocation >= 0)
			{
				string endsym = "";
				// A delimiter at the very start produces an empty piece. strLocation is recomputed
				// so the branch below can handle the next delimiter in the same pass.
				if (strLocation == 0)
				{
					str = str.Substring(strLocation + symbol.Length);
					endsym = str;
					ArraysList.Add("");
					strLocation = str.IndexOf(symbol, StringComparison.CurrentCultureIgnoreCase);
				}

				if (strLocation >= 1)
				{
					Left = str.Substring(0, strLocation);

					endsym = str;
					ArraysList.Add(Left);
					str = str.Substring(strLocation + symbol.Length);

					strLocation = str.IndexOf(symbol, StringComparison.CurrentCultureIgnoreCase);
				}
				// When the text ended with a delimiter, str is now empty, so the trailing empty
				// piece is added here; the check after the loop only adds non-empty tails.
				if (str.Length == 0)
					ArraysList.Add("");
			}

			if (str.Length > 0)
			{
				ArraysList.Add(str);
			}

			return ArraysList;
		}

		/// <summary>
		/// Returns the first len characters and removes them from str; if str is shorter, it
		/// returns "" and leaves str as it was.
		/// </summary>
		public static string CutString(ref string str, int len)
		{
			//Len is a length datatype is integer
			if (str.Length >= len)
			{
				string Left = str.Substring(0, len);
				str = str.Substring(len);
				return Left;
			}
			else
				return "";
		}
		/// <summary>
		/// Keeps only the characters '0' to '9', in order, so "(02) 1234-5678" gives "0212345678".
		/// </summary>
		public static string GetNumber(string str)
		{
			string strReturn = "";
			foreach (char c in str)
			{
				if (c >= '0' && c <= '9')
					strReturn += c;
			}

			return strReturn;
		}
		/// <summary>
		/// 判斷是不是數字
		/// </summary>
		/// <param name="strNumber"></param>
		/// <returns></returns>
		public static bool IsNumber(string strNumber)
		{
			// Accepts one or more digits, an optional dot, then any digits: "12", "12." and "1.5"
			// match, while ".5" and "-1" do not. In .NET, \d also matches non-ASCII Unicode
			// digits.
			System.Text.RegularExpressions.Regex regex = new System.Text.RegularExpressions.Regex(@"^\d+(\.)?\d*$");
			return regex.IsMatch(strNumber);
		}

		/// <summary>
		/// 去除全型半型空白
		/// </summary>
		/// <param name="str"></param>
		/// <returns></returns>
		public static string MiddleTrim(string str)
		{
			// The loop below drops every character whose one-character string trims to empty,
			// wherever it occurs. That covers every Unicode white-space character, including the
			// full-width ideographic space, so "a b c" becomes "abc".
			str = str.Trim();
			char[] charArr = str.ToCharArray();
			List<char> tempChar = new List<char>();
			foreach (char cRemove in charArr)
			{
				if (cRemove.ToString().Trim() != "") tempChar.Add(cRemove);
			}
			charArr = tempChar.ToArray();
			string strReplace = new string(charArr);
			return strReplace;
		}


		/// <summary>
		/// 取得xxx1(中間)xxxx
		/// </summary>
		/// <param name="str"></param>
		/// <param name="FromStr"></param>
		/// <param name="Tostr"></param>
		/// <returns></returns>
		public static string GetStringbetweenChar(string str, string FromStr, string Tostr)
		{
			// Takes the text after the first FromStr and before the last Tostr. Only one character
			// after FromStr's start is skipped, so it is meant for one-character markers:
			// "a[b]c[d]e" with "[" and "]" gives "b]c[d". It returns "" when either marker is
			// missing, when FromStr is the last character, or when the last Tostr is not after the
			// first FromStr.
			int indexoffirstchar = str.IndexOf(FromStr);
			int indexoflastchar = str.LastIndexOf(Tostr);
			if (indexoffirstchar != -1 &&
				indexoflastchar > 0 &&
				indexoffirstchar != str.Length - 1)
			{
				if (indexoflastchar > indexoffirstchar)
				{
					string between = str.Substring(indexoffirstchar + 1,
						indexoflastchar - indexoffirstchar - 1);
					return between;
				}
			}
			return "";
		}


		/// <summary>
		/// 同樣格式有很多時，則全部取出傳回StringArray
		/// </summary>
		/// <param name="str"></param>
		/// <param name="FromStr"></param>
		/// <param name="Tostr"></param>
		/// <returns></returns>
		public static string[] GetStringArraybetweenChar(string str, string FromStr, string Tostr)
		{
			List<string> arylist = new List<string>();
			// Repeats the extraction from the front, each time taking the first FromStr and the
			// first Tostr, then removing everything through that Tostr: "[a][b]" gives ["a","b"].
			// It stops at the first Tostr that is not after FromStr, so "]x[y]" gives an empty
			// array.
			while ((str.IndexOf(FromStr) != -1) && (str.IndexOf(Tostr) != -1))
			{
				int indexoffirstchar = str.IndexOf(FromStr);
				int indexoflastchar = str.IndexOf(Tostr);
				if (indexoffirstchar != -1 &&
					indexoflastchar > 0 &&
					indexoffirstchar != str.Length - 1)
				{
					if (indexoflastchar > indexoffirstchar)
					{
						string between = str.Substring(indexoffirstchar + 1,
							indexoflastchar - indexoffirstchar - 1);
						arylist.Add(between);
						str = str.Remove(0, indexoflastchar + 1);
					}
					else
						break;
				}
				else
					break;
			}
			return arylist.ToArray();
		}

		/// <summary>
		/// 時間格式字串轉換
		/// </summary>
		/// <param name="str"></param>
		/// <returns></returns>
		public static DateTime ConvertStringToDateTime(string str)
		{
			// Expects at least 14 digits in a fixed layout: year in characters 0-3, month 4-5, day
			// 6-7, hour 8-9, minute 10-11 and second 12-13; anything after is ignored. A shorter
			// string makes Substring throw, non-digits make int.Parse throw, and out-of-range
			// fields make the DateTime constructor throw.
			DateTime DT = new DateTime(int.Parse(str.Substring(0, 4)), int.Parse(str.Substring(4, 2)), int.Parse(str.Substring(6, 2)),
				int.Parse(str.Substring(8, 2)), int.Parse(str.Substring(10, 2)), int.Parse(str.Substring(12, 2)));
			return DT;
		}

		/// <summary>
		/// 傳入有特殊字元的 String, 傳回去除特殊字元後的的 String
		/// </summary>
		/// <param name="str"></param>
		/// <returns></returns>
		public static string ASCIIFilter(string str, EFilterMode mode)
		{
			// Round-trips through Encoding.Default, whose code page depends on the runtime and
			// system. Multi-byte characters become bytes of 128 or more, so modes such as Text
			// remove them completely.
			byte[] b = System.Text.Encoding.Default.GetBytes(str);

			b = ASCIIFilter(b, mode);

			string nstr = System.Text.Encoding.Default.GetString(b);

			return nstr;
		}
		/// <summary>
		/// 消除非ASCII字符: keeps the printable ASCII text and the space, as mode Text.
		/// </summary>
		public static string ASCIIFilter(string str)
		{
			return ASCIIFilter(str, EFilterMode.Text);
		}
		/// <summary>
		/// Byte overload with the same default, mode Text.
		/// </summary>
		public static byte[] ASCIIFilter(byte[] bytes)
		{
			return ASCIIFilter(bytes, EFilterMode.Text);
		}
		/// <summary>
		/// 傳入有特殊字元的 byte[], 傳回去除特殊字元後的的 byte[]
		/// </summary>
		/// <param name="bytes"></param>
		/// <returns></returns>
		public static byte[] ASCIIFilter(byte[] bytes, EFilterMode mode)
		{
			// Printable means 33 to 126, so the space character (32) is treated as non-printable
			// too. All drops every such byte. Head and Tail trim only the leading or trailing run,
			// and HeadAndTail trims both. Input with no printable byte gives an empty array.
			// Text, Code1, FilterOut and normal keep the text with its spaces (32 to 126) and drop
			// the rest, such as CR, LF and the zero bytes of UTF-16; Space turns each such byte
			// into a space instead. OnlyNumberAndLetter keeps 0-9, A-Z and a-z, RemoveCtrlChars
			// drops only the control bytes (below 32 and 127), fmNull drops only zero bytes.
			// TAF_FilterAll is All and TAF_FilterSALT trims start and last as HeadAndTail.
			byte[] result = null;

			// Each case builds a new array and leaves the input unchanged. Every named value of
			// EFilterMode has a case, so result is only left null for a value outside the enum.
			switch (mode)
			{
				case EFilterMode.Text:
				case EFilterMode.Code1:
				case EFilterMode.FilterOut:
				case EFilterMode.normal:
					List<byte> ts = new List<byte>();
					foreach (byte b in bytes)
					{
						if (b >= 32 && b < 127)
							ts.Add(b);
					}
					result = ts.ToArray();
					break;
				case EFilterMode.Space:
					// Space keeps the length unchanged: {0x41,0x0D,0x0A,0x42} becomes "A", two
					// spaces, then "B".
					result = new byte[bytes.Length];
					for (int i = 0; i < bytes.Length; i++)
						result[i] = (bytes[i] >= 32 && bytes[i] < 127) ? bytes[i] : (byte)32;
					break;
				case EFilterMode.OnlyNumberAndLetter:
					List<byte> ns = new List<byte>();
					foreach (byte b in bytes)
					{
						if ((b >= '0' && b <= '9') || (b >= 'A' && b <= 'Z') || (b >= 'a' && b <= 'z'))
							ns.Add(b);
					}
					result = ns.ToArray();
					break;
				case EFilterMode.RemoveCtrlChars:
					List<byte> cs = new List<byte>();
					foreach (byte b in bytes)
					{
						// Bytes of 128 and above pass here, so non-ASCII text survives this mode.
						if (b >= 32 && b != 127)
							cs.Add(b);
					}
					result = cs.ToArray();
					break;
				case EFilterMode.fmNull:
					List<byte> zs = new List<byte>();
					foreach (byte b in bytes)
					{
						if (b != 0)
							zs.Add(b);
					}
					result = zs.ToArray();
					break;
				case EFilterMode.TAF_FilterAll:
				case EFilterMode.All:
					List<byte> bs = new List<byte>();
					foreach (byte b in bytes)
					{
						if (b > 32 && b < 127)
							bs.Add(b);
					}
					result = bs.ToArray();
					break;
				case EFilterMode.Head:
					int iCutHead = -1;
					for (int i = 0; i < bytes.Length; i++)
					{
						if (bytes[i] > 32 && bytes[i] < 127)
						{
							iCutHead = i;
							break;
						}
					}
					// Example: {0x20,0x20,0x41,0x20} keeps everything from index 2 and gives
					// {0x41,0x20}.
					if (iCutHead >= 0)
						result = GetBytes(bytes, iCutHead, bytes.Length - iCutHead);
					else
						result = new byte[0];
					break;
				case EFilterMode.Tail:
					int iCutTail = -1;
					for (int i = bytes.Length - 1; i >= 0; i--)
					{
						if (bytes[i] > 32 && bytes[i] < 127)
						{
							iCutTail = i;
							break;
						}
					}
					if (iCutTail >= 0)
						result = GetBytes(bytes, 0, iCutTail + 1);
					else
						result = new byte[0];
					break;
				case EFilterMode.TAF_FilterSALT:
				case EFilterMode.HeadAndTail:
					int iCutU = -1;
					int iCutD = -1;
					for (int i = 0; i < bytes.Length; i++)
					{
						if (bytes[i] > 32 && bytes[i] < 127)
						{
							iCutU = i;
							break;
						}
					}
					for (int i = bytes.Length - 1; i >= 0; i--)
					{
						if (bytes[i] > 32 && bytes[i] < 127)
						{
							iCutD = i;
							break;
						}
					}
					// If a printable byte exists, the backward scan found one too, so iCutD is at
					// least iCutU and the length is positive. {0x20,0x41,0x20,0x42,0x0A} gives
					// {0x41,0x20,0x42}.
					if (iCutU >= 0)
						result = GetBytes(bytes, iCutU, iCutD - iCutU + 1);
					else
						result = new byte[0];
					break;
			}

			return result;
		}
	}
}

namespace Cydatro.AVLS.GHost.Utility.Application
{
	using Cydatro.AVLS.GHost.Utility.ByteStr;

	/// <summary>
	/// 全球化國碼比對
	/// </summary>
	public abstract class TGlobalizationPhoneNumberCompare
	{
		/// <summary>
		/// 語系
		/// </summary>
		protected int LCID;
		/// <summary>
		/// 比對電話
		/// </summary>
		/// <param name="Phone1"></param>
		/// <param name="Phone2"></param>
		/// <returns></returns>
		public abstract bool Compare(string Phone1, string Phone2);
		

		/// <summary>
		/// 取得該區域國碼
		/// </summary>
		protected string RegionCode = "";
		/// <summary>
		/// 比對的最小長度
		/// 若比對的長度未達此長度則等候
		/// </summary>
		protected int MinimalLength = 0;
		/// <summary>
		/// 子物件的建構元
		/// </summary>
		public TGlobalizationPhoneNumberCompare()
		{
		}

		/// <summary>
		/// 比對的工廠函數
		/// </summary>
		/// <param name="LCID"></param>
		/// <returns></returns>
		public static TGlobalizationPhoneNumberCompare GetInstance(int LCID)
		{
			// Both the 1028 case and the fall-through return TPhoneNumber_Taiwan, so any LCID
			// gives that comparer.
			int Locale = LCID;
			switch (Locale)
			{
				case 1028:
					return new TPhoneNumber_Taiwan();
			}
			return new TPhoneNumber_Taiwan();
		}
		/// <summary>
		/// 提供 GetInstance 函式
		/// </summary>
		/// <returns></returns>
		public static TGlobalizationPhoneNumberCompare GetInstance()
		{
			// Reads the calling thread's current culture LCID and passes it to the overload above.
			int Locale = System.Globalization.CultureInfo.CurrentCulture.LCID;
			return GetInstance(Locale);
		}

		/// <summary>
		/// 切割電話號碼後 比較字串大小
		/// </summary>
		/// <param name="Phone1"></param>
		/// <param name="Phone2"></param>
		/// <param name="MinLength"></param>
		/// <returns></returns>
		public static bool Compare(string Phone1, string Phone2, int MinLength)
		{
			//切割電話號碼
			string cutPhone1;
			string cutPhone2;

			// Keeps only the last MinLength characters of each number and compares a shorter
			// number whole. "0912345678" and "+886912345678" with MinLength 6 both reduce to
			// "345678" and match. No digits are extracted first, so separators inside the last
			// MinLength characters take part, and CompareTo is culture-sensitive.
			if (Phone1.Length >= MinLength)
				cutPhone1 = Phone1.Substring(Phone1.Length - MinLength, MinLength);
			else
				cutPhone1 = Phone1;
			if (Phone2.Length >= MinLength)
				cutPhone2 = Phone2.Substring(Phone2.Length - MinLength, MinLength);
			else
				cutPhone2 = Phone2;
			//比對電話號碼
			if (cutPhone1.CompareTo(cutPhone2) == 0)
				return true;
			else
				return false;
		}
	}





	/// <summary>
	/// 台灣號碼比對類別
	/// </summary>
	public class TPhoneNumber_Taiwan : TGlobalizationPhoneNumberCompare
	{
		/// <summary>
		/// 子物件的建構元
		/// </summary>
		public TPhoneNumber_Taiwan()
		{
			// RegionCode is the digit run Compare removes from the front when found; MinimalLength
			// is the number of trailing digits that must match.
			RegionCode = "886";
			MinimalLength = 6;
		}
		/// <summary>
		/// 比對電話
		/// </summary>
		/// <param name="Phone1"></param>
		/// <param name="Phone2"></param>
		/// <returns></returns>
		public override bool Compare(string Phone1, string Phone2)
		{
			//剔除國碼
			Phone1 = TByteArray.GetNumber(Phone1);
			// Digits only, so spaces, dashes, plus signs and parentheses do not affect the search
			// for the region code.
			Phone2 = TByteArray.GetNumber(Phone2);
			// Everything up to and including the first "886" is dropped, wherever it occurs in the
			// digits, as long as at least MinimalLength digits remain after it. For example,
			// "+886-912-345-678" becomes "912345678".
			int Location1 = Phone1.IndexOf(this.RegionCode);
			if (Location1 >= 0 && Phone1.Length - Location1 - this.RegionCode.Length >= this.MinimalLength)
				Phone1 = Phone1.Substring(Location1 + this.RegionCode.Length);
			Location1 = Phone2.IndexOf(this.RegionCode);
			if (Location1 >= 0 && Phone2.Length - Location1 - this.RegionCode.Length >= this.MinimalLength)
				Phone2 = Phone2.Substring(Location1 + this.RegionCode.Length);
			//比對電話
			if (Phone1.Length >= this.MinimalLength
				&& Phone2.Length >= this.MinimalLength)
			{
				// Both numbers need at least six digits left, otherwise the result is false; then
				// only the last six are compared. "02-2345-6789" and "886223456789" reduce to
				// "0223456789" and "223456789", which both end in "456789" and so match.
				Phone1 = Phone1.Substring(Phone1.Length - this.MinimalLength);
				Phone2 = Phone2.Substring(Phone2.Length - this.MinimalLength);
				if (Phone1.CompareTo(Phone2) == 0)
				{
					return true;
				}
			}
				return false;
		}
	}
}

namespace Cydatro.AVLS.GHost.Utility.Application
{
	/// <summary>
	/// 智慧型工作委託類別
	/// </summary>
	public class TSmartTask
	{

		#region 自訂事件
		/// <summary>
		/// 處理完成事件
		/// </summary>
		public event SmartTaskEventHandler TaskDone;

		/// <summary>
		/// 處理逾時事件
		/// </summary>
		public event SmartTaskEventHandler TimerOut;
		#endregion

		/// <summary>
		/// Start of the timeout window. It is set at construction and again only when the check
		/// succeeds, so for unfinished work the timeout counts from construction.
		/// </summary>
		private System.DateTime FLastTime;
		/// <summary>
		/// Fires CheckTaskDone every CheckTime milliseconds on a thread-pool thread until success,
		/// timeout or Dispose stops it.
		/// </summary>
		private System.Timers.Timer	FCheckTimer;
		/// <summary>
		/// Supplies ProcedureCheck, which reports whether the work is done, and ProcedureDo, which
		/// is called for another step while it is not. It is null after Dispose.
		/// </summary>
		private ICheck FCheck;
		/// <summary>
		/// 是否非同步疊代
		/// </summary>
		public bool ContinueCheck
		{
			get
			{
				return FContinueCheck;
			}
			set
			{
				FContinueCheck = value;
			}
		}

		/// <summary>
		/// Milliseconds allowed after FLastTime before TimerOut is raised.
		/// </summary>
		private int		FTimeOut	= 0;
		private int		FCheckTime	= 0;
		
		private bool	FContinueCheck	= false;

		/// <summary>
		/// Timing starts here, because FLastTime is taken and the timer started in the constructor.
		/// Subscribe to TaskDone and TimerOut promptly after creating the object; a tick with no
		/// subscriber raises nothing.
		/// </summary>
		public TSmartTask( ICheck Check, int TimeOut, int CheckTime )
		{
			FCheck		= Check;
			FTimeOut	= TimeOut;
			FLastTime	= System.DateTime.Now;
			FCheckTime	= CheckTime;
			FCheckTimer = new System.Timers.Timer(FCheckTime);
			FCheckTimer.Elapsed += new System.Timers.ElapsedEventHandler(CheckTaskDone) ;
			FCheckTimer.Start();
		}
		/// <summary>
		/// Each tick does one of three things under a lock on FCheck. On success it stops the timer
		/// and raises TaskDone. Otherwise, if more than FTimeOut ms have passed since FLastTime, it
		/// stops and raises TimerOut; if not, it calls ProcedureDo for another step. With TimeOut
		/// 5000 and CheckTime 1000, roughly five unsuccessful ticks run ProcedureDo before a later
		/// one raises TimerOut.
		/// </summary>
		private void CheckTaskDone( object sender, System.Timers.ElapsedEventArgs e )
		{
			if ( FCheck != null )
			{
				// The lock keeps ticks from overlapping, since System.Timers.Timer can raise
				// Elapsed again while a slow check is still running.
				lock ( FCheck )
				{
					if ( FCheck.ProcedureCheck() )
					{
						FLastTime = System.DateTime.Now;
						FCheckTimer.Stop();
						if(TaskDone != null)
							TaskDone(this);
						//開發人員自訂處理
					}
					else
					{
						if ( FLastTime.AddMilliseconds( FTimeOut ) < System.DateTime.Now )
						{
							//停指定定時檢查
							FCheckTimer.Stop();
							//開發人員自訂Timeout處理
							if(TimerOut != null)
								TimerOut(this);
						}
						else
						{
							//執行檢查中
							FCheck.ProcedureDo();
						}
					}
				}
			}
		}
		/// <summary>
		/// Stops and releases the timer and drops the check, so a tick that starts afterwards finds
		/// FCheck null and does nothing.
		/// </summary>
		public void Dispose()
		{
			//停指定定時檢查
			FCheckTimer.Enabled	= false;
			FCheckTimer.Dispose();
			FCheck	= null;
		}
	}
}

namespace Cydatro.AVLS.GHost.Utility.Application
{
	/// <summary>
	/// 一次性的工作委派類別
	/// </summary>
	public abstract class TDoTask
	{
		/// <summary>
		/// Signature of the finish event; the object passed is the task's result, which
		/// TWaitForTask returns from RunTask. TWaitForTask expects EvFinishTaskEventHandler to be
		/// raised when DoTask's work completes, and calls StopTask on timeout.
		/// </summary>
		public delegate void TaskEventHandler( object aObject );


		#region 自訂事件
		/// <summary>
		/// 確認工作被處理完成
		/// </summary>
		public abstract event TaskEventHandler EvFinishTaskEventHandler;
		#endregion

		/// <summary>
		/// 處理工作
		/// </summary>
		public abstract void DoTask();
		/// <summary>
		/// 停止工作
		/// </summary>
		public abstract void StopTask();
	}
}

namespace Cydatro.AVLS.GHost.Utility.Application
{
	/// <summary>
	/// 等候工作執行完畢類別
	/// </summary>
	public class TWaitForTask
	{
		private TDoTask FTask;
		/// <summary>
		/// Shared between the calling thread and the worker thread. It is none before the start,
		/// Wait while running, done once the finish event fires, and TimeOut when RunTask gives up.
		/// </summary>
		private EDoState FDoState;
		private System.Threading.Thread FCheckThread;
		/// <summary>
		/// The result handed to the finish event, returned by RunTask when the state is done.
		/// </summary>
		private object TaskResult;

		/// <summary>
		/// Subscribes to the task's finish event on every call, so running the same TDoTask through
		/// RunTask twice adds a second handler.
		/// </summary>
		private void SetTask( TDoTask DoTask )
		{
			FTask			= DoTask;
			FTask.EvFinishTaskEventHandler += new TDoTask.TaskEventHandler( FTask_EvFinishTaskEventHandler );
		}


		/// <summary>
		/// Runs on whichever thread the task raises it from; setting done is what ends the polling
		/// loop in Action.
		/// </summary>
		private void FTask_EvFinishTaskEventHandler(object aObject )
		{
			TaskResult	= aObject;
			FDoState	= EDoState.done;
		}

		/// <summary>
		/// 執行工作
		/// </summary>
		/// <param name="TimeOut"></param>
		/// <param name="DoTask"></param>
		/// <returns></returns>
		public object RunTask( int TimeOut, TDoTask DoTask )
		{
			// Reset before starting, so a state left from an earlier run cannot end this one.
			FDoState	= EDoState.none;
			SetTask( DoTask );
			if ( FTask != null )
			{			
				FCheckThread	= new System.Threading.Thread( new System.Threading.ThreadStart( Action ) );
				FCheckThread.Start();
				// Blocks the caller for at most TimeOut milliseconds; Join returns earlier once
				// Action's loop sees done.
				FCheckThread.Join( TimeOut );
				// Still Wait means the finish event did not arrive in time, so the worker is
				// aborted, the task is asked to stop, and the result is null. If Join returns
				// before Action has set Wait, the state is still none and this branch is not
				// taken.
				if ( FDoState == EDoState.Wait )
				{
					FDoState	= EDoState.TimeOut;
					FCheckThread.Abort();
					DoTask.StopTask();
				}
			}
			// Only done returns TaskResult; none, Wait and TimeOut all give null. A task whose
			// real result is null therefore looks the same as a timeout.
			switch ( FDoState)
			{
				case EDoState.done:
					return TaskResult;
			}
			return null;
		}

		/// <summary>
		/// Worker body: it marks the state Wait, starts the task on this thread, then polls every
		/// 100 ms until the finish event changes the state. If DoTask raises the event before
		/// returning, the loop exits at once.
		/// </summary>
		private void Action()
		{
			FDoState	= EDoState.Wait;
			FTask.DoTask();
			while ( FDoState == EDoState.Wait )
			{
				System.Threading.Thread.Sleep( 100 );
			}
		}
	}
}
