/*
 * Helpers for hashing, symmetric encryption and GZip compression of byte arrays and strings. The
 * AES routines turn a key of any length into a 16-byte key by MD5-hashing it with GetMD5Code, so
 * AESEncode and AESDecode must be given the same key bytes for a round trip. DataCompress and
 * DataRestore are each other's inverse. The ref parameters are only read and never reassigned.
 */
using Cydatro.AVLS.GHost.Utility.ByteStr;
using System;
using System.Security.Cryptography;
using System.IO;
using System.IO.Compression;

namespace Cydatro.AVLS.GHost.Utility.Encryption
{
    /// <summary>
    /// 加密公用程式
    /// </summary>
    public class TEncryption
    {
        /// <summary>
        /// 取得MD5加密後的結果
        /// 
        /// </summary>
        /// <param name="key">要進行MD5序列碼的Key</param>
        /// <returns></returns>
        public static Byte[] GetMD5Code(ref String key)
        {
            Byte[] bResult;
            MD5CryptoServiceProvider MD5cp = new MD5CryptoServiceProvider();
            // The hash is computed over the bytes that TByteArray.ConvertToBytes produces. It
            // matches hashes of the same text computed elsewhere only if they use that same
            // conversion.
            bResult = TByteArray.ConvertToBytes(key);
            return MD5cp.ComputeHash(bResult);
        }
        /// <summary>
        /// 取得MD5加密後的結果
        /// 
        /// </summary>
        /// <param name="key">要進行MD5序列碼的Key</param>
        /// <returns></returns>
        public static Byte[] GetMD5Code(ref Byte[] key)
        {
            MD5CryptoServiceProvider MD5cp = new MD5CryptoServiceProvider();
            return MD5cp.ComputeHash(key);
        }
        /// <summary>
        /// 把得到的結果轉成字串
        /// </summary>
        /// <param name="MD5Value"></param>
        /// <returns></returns>
        public static String GetMD5Str(ref Byte[] MD5Value)
        {
            String Result = "";
            Int32 num;
            Byte tm;
            // Each input byte contributes two strings, in this order: first the one for the field
            // read with arguments (4, 4), then the one for (0, 4).
            foreach (Byte itm in MD5Value)
            {
                tm = itm;
                num = TByteArray.GetBitFromValue(tm, 4, 4);
                Result += TByteArray.ConverNumToString(num);
                num = TByteArray.GetBitFromValue(tm, 0, 4);
                Result += TByteArray.ConverNumToString(num);
            }
            return Result;
        }
        /// <summary>
        /// AES進行加密
        /// </summary>
        /// <param name="Content"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        public static Byte[] AESEncode(ref Byte[] Content, ref Byte[] key)
        {
            // MD5 of the key always gives 16 bytes, so RijndaelManaged runs with a 128-bit key
            // whatever the key's length. It uses its default CBC mode and PKCS7 padding, so output
            // is padded to whole 16-byte blocks; e.g. 20 content bytes encrypt to 32.
            Byte[] rbytekey = GetMD5Code(ref key);
            RijndaelManaged Aes = new RijndaelManaged();
            ICryptoTransform encryptor = Aes.CreateEncryptor(rbytekey, rbytekey);
            Byte[] eContent = encryptor.TransformFinalBlock(Content, 0, Content.Length);
            return eContent;
        }
        /// <summary>
        /// AES進行解密
        /// </summary>
        /// <param name="Content"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        public static Byte[] AESDecode(ref Byte[] Content, ref Byte[] key)
        {
            Byte[] rbytekey = GetMD5Code(ref key);
            RijndaelManaged Aes = new RijndaelManaged();
            ICryptoTransform encryptor = Aes.CreateDecryptor(rbytekey, rbytekey);
            // Content must be whole 16-byte blocks produced with the same key; otherwise
            // TransformFinalBlock normally throws a CryptographicException.
            Byte[] eContent = encryptor.TransformFinalBlock(Content, 0, Content.Length);
            return eContent;
        }
        /// <summary>
        /// 壓縮指定Bytes至指定Bytes
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public static Byte[] DataCompress(ref Byte[] data)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                // leaveOpen is true so that Close can write the GZip trailer while ms stays
                // readable; ToArray then returns the complete compressed bytes.
                GZipStream zip = new GZipStream(ms, CompressionMode.Compress, true);
                zip.Write(data, 0, data.Length);
                zip.Close();
                Byte[] buffer = new Byte[ms.Length];
                ms.Seek(0, SeekOrigin.Begin);
                ms.Read(buffer, 0, buffer.Length);
                return ms.ToArray();
            }
        }
        /// <summary>
        /// 還原指定Bytes至解壓後的壓縮檔
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public static Byte[] DataRestore(ref Byte[] data)
        {
            using (MemoryStream ms = new MemoryStream(data))
            {
                using (GZipStream zip = new GZipStream(ms, CompressionMode.Decompress))
                {
                    MemoryStream ResultStream = new MemoryStream();
                    BinaryWriter write = new BinaryWriter(ResultStream);
                    try
                    {
                        // Decompresses one byte at a time until ReadByte returns -1 at the end of
                        // the GZip data, collecting the output in ResultStream.
                        while (true)
                        {
                            int ch = zip.ReadByte();
                            if (ch < 0)
                                break;
                            write.Write((Byte)ch);
                        }
                        return ResultStream.ToArray();
                    }
                    finally
                    {
                        write.Close();
                        ResultStream.Close();
                    }
                }
            }
        }        
    }
}
