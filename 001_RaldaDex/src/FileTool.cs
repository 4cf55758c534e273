/*
 * Stores arrays of SARTCData as files by serializing them to XML, encrypting the bytes with
 * TEncryption.AESEncode under the shared Key, and writing the result, while OpenBin runs the same
 * steps in reverse. MakeXML and ParserXML share one XmlSerializer built for SARTCData[], so a file
 * written by SaveBin is read back through OpenBin with the same Key. Both file methods catch every
 * exception and report failure by value: false from SaveBin, an empty array from OpenBin.
 */
using System.Text;
using System.IO;

using System.Xml.Serialization;

namespace RaldaDex
{
    /// <summary>
    /// 檔案對應
    /// </summary>
    public class FileTool
    {
        /// <summary>
        /// XML 編碼用
        /// </summary>
        static private XmlSerializer serializer = new XmlSerializer(typeof(SARTCData[]));
        /// <summary>
        /// Passed by ref to both AESEncode and AESDecode, so a file written with one value of this
        /// key opens only with the same value.
        /// </summary>
        static private byte[] Key = Encoding.ASCII.GetBytes("KEY_PLACEHOLDER");

        /// <summary>
        /// 製作XML檔
        /// </summary>
        /// <param name="MITATODatas"></param>
        public static byte[] MakeXML(SARTCData[] MITATODatas)
        {
            using (MemoryStream Ms = new MemoryStream())
            {
                serializer.Serialize(Ms, MITATODatas);
                return Ms.ToArray();
            }
        }

        /// <summary>
        /// 解析XML 檔
        /// </summary>
        /// <param name="Content"></param>
        /// <returns></returns>
        public static SARTCData[] ParserXML(byte[] Content)
        {
            using (MemoryStream Ms = new MemoryStream(Content))
            {
                SARTCData[] ARTCs = null;
                ARTCs = (SARTCData[])serializer.Deserialize(Ms);
                return ARTCs;
            }
        }

        /// <summary>
        /// 儲存二進位OK
        /// </summary>
        /// <param name="MITATOData"></param>
        /// <param name="Path"></param>
        /// <returns></returns>
        public static bool SaveBin(SARTCData[] MITATOData, string Path)
        {
            try
            {
                byte[] Content = MakeXML(MITATOData);
                byte[] Coded = Cydatro.AVLS.GHost.Utility.Encryption.TEncryption.AESEncode(ref  Content, ref Key);

                // FileMode.Create truncates any existing file at Path, so each save replaces its
                // old contents.
                using (BinaryWriter BW = new BinaryWriter(new FileStream(Path, FileMode.Create)))
                {
                    BW.Write(Coded);
                    BW.Close();
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static SARTCData[] OpenBin(string Path)
        {
            try
            {
                BinaryReader BR = new BinaryReader(File.Open(Path, FileMode.Open));
                byte[] Content = BR.ReadBytes((int)BR.BaseStream.Length);
                byte[] Coded = Cydatro.AVLS.GHost.Utility.Encryption.TEncryption.AESDecode(ref  Content, ref Key);
                SARTCData[] Data = ParserXML(Coded);
                BR.Close();
                return Data;
            }
            catch
            {
                // An empty array here covers a missing or unreadable file, a failed decode or
                // invalid XML, and cannot be told apart from a file holding zero records.
                return new SARTCData[] {};
            }
        }
    }
}
