/*
 * Reads and writes INI settings in two ways: by file path through the Windows private-profile
 * functions, and by scanning an INI held in a Stream line by line with a parser of its own.
 * GetINIIntoValue builds on the path-based GetINI and turns the text it reads into a boxed value
 * of a requested primitive type. The Stream reader runs GetSection and GetValue on each line and
 * carries the current section from one line to the next.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.IO;

namespace Cydatro.AVLS.GHost.Utility.ExtreSource
{
    /// <summary>
    /// INI檔案存取
    /// </summary>
    public class TiniFile
    {

        /// <summary>
        /// The A entry point with the default ANSI marshalling, so section, key, default and file
        /// name pass as text in the system code page.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern int GetPrivateProfileStringA(
            string lpAppName,
            string lpKeyName,
            string lpDefault,
            StringBuilder lpReturnedString,
            int nSize,
            string lpFileName);

        /// <summary>
        /// ExactSpelling binds to the named entry point as written; SetLastError lets
        /// Marshal.GetLastWin32Error report the reason after a zero return.
        /// </summary>
        [DllImport("kernel32",
            EntryPoint = "WritePrivateProfileStringA",
            CharSet = CharSet.Ansi,
            ExactSpelling = true,
            SetLastError = true)]
        private static extern int WritePrivateProfileString(
            string lpApplicationName,
            string lpKeyName,
            string lpString,
            string lpFileName);

        /// <summary>
        /// 讀取INI檔案（開啟檔案讀取）
        /// </summary>
        /// <param name="Section">INI節點名稱</param>
        /// <param name="AppName">INI鍵值</param>
        /// <param name="lpDefault">找不到INI鍵值的預設值</param>
        /// <param name="FileName">INI檔案位置</param>
        /// <returns>INI字串內容</returns>
        public String GetINI(String Section, String AppName, String lpDefault, String FileName)
        {
            // Capacity and nSize are both 65535, so the API never writes past the buffer and
            // truncates longer values. Its return count is ignored; when the key or the file is
            // missing, the API copies lpDefault, and that text is what comes back.
            StringBuilder aStringBuilder = new StringBuilder(65535);
            GetPrivateProfileStringA(Section, AppName,
                lpDefault, aStringBuilder, 65535, FileName);
            return aStringBuilder.ToString();
        }
        /// <summary>
        /// 讀取INI檔案傳換為指定類型
        /// </summary>
        /// <param name="Section">INI節點名稱</param>
        /// <param name="AppName">INI鍵值</param>
        /// <param name="lpDefault">找不到INI鍵值的預設值</param>
        /// <param name="FileName">INI檔案位置</param>
        /// <param name="aType">欲轉換的目標類型</param>
        public object GetINIIntoValue(String Section, String AppName, String lpDefault, String FileName, Type aType)
        {
            String Result = GetINI(Section, AppName, lpDefault, FileName);
            // Every numeric case follows one order: parse the text read, then lpDefault, then
            // return zero of that type. The API already substitutes lpDefault for a missing key,
            // so the second parse matters when the key exists but its text fails; for Int32, value
            // "abc" with default "5" gives 5, and with default "x" gives 0.
            switch (Type.GetTypeCode(aType))
            {
                case TypeCode.Boolean:
                    {
                        Boolean OutValue;
                        // Boolean.TryParse accepts only "True" or "False" in any letter case, so
                        // "1" or "yes" fall through to the default.
                        if (Boolean.TryParse(Result, out OutValue))
                            return OutValue;
                        if (Boolean.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return false;
                    }
                case TypeCode.Byte:
                    {
                        Byte OutValue;
                        // Text outside 0 to 255, such as "300", fails here and moves on to the
                        // default.
                        if (Byte.TryParse(Result, out OutValue))
                            return OutValue;
                        if (Byte.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        // The fallback zero is boxed as the requested type, so a caller can unbox
                        // it to that type on this path.
                        return (Byte)0;
                    }
                case TypeCode.Double:
                    {
                        Double OutValue;
                        // Parsing uses the current culture's number format, so decimal and group
                        // separators in the file must match the machine's culture.
                        if (Double.TryParse(Result, out OutValue))
                            return OutValue;
                        if (Double.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (Double)0;
                    }
                case TypeCode.Int16:
                    {
                        Int16 OutValue;
                        if (Int16.TryParse(Result, out OutValue))
                            return OutValue;
                        if (Int16.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (Int16)0;
                    }
                case TypeCode.Int32:
                    {
                        Int32 OutValue;
                        if (Int32.TryParse(Result, out OutValue))
                            return OutValue;
                        if (Int32.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return 0;
                    }
                case TypeCode.Int64:
                    {
                        Int64 OutValue;
                        if (Int64.TryParse(Result, out OutValue))
                            return OutValue;
                        if (Int64.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (Int64)0;
                    }
                case TypeCode.SByte:
                    {
                        SByte OutValue;
                        if (SByte.TryParse(Result, out OutValue))
                            return OutValue;
                        if (SByte.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (SByte)0;
                    }
                case TypeCode.Single:
                    {
                        Single OutValue;
                        if (Single.TryParse(Result, out OutValue))
                            return OutValue;
                        if (Single.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (Single)0;
                    }

                case TypeCode.UInt16:
                    {
                        UInt16 OutValue;
                        if (UInt16.TryParse(Result, out OutValue))
                            return OutValue;
                        if (UInt16.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (UInt16)0;
                    }
                case TypeCode.UInt32:
                    {
                        UInt32 OutValue;
                        if (UInt32.TryParse(Result, out OutValue))
                            return OutValue;
                        if (UInt32.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (UInt32)0;
                    }
                case TypeCode.UInt64:
                    {
                        UInt64 OutValue;
                        if (UInt64.TryParse(Result, out OutValue))
                            return OutValue;
                        if (UInt64.TryParse(lpDefault, out OutValue))
                            return OutValue;
                        return (UInt64)0;
                    }
                case TypeCode.String:
                    {
                        return Result;
                    }
            }
            // Any other type code, such as Decimal, Char or DateTime, gives null, which throws
            // NullReferenceException if a caller unboxes it to a value type.
            return null;
        }
        /// <summary>
        /// 寫入INI檔案（開啟檔案寫入）
        /// </summary>
        /// <param name="Section">INI節點名稱</param>
        /// <param name="AppName">INI鍵值</param>
        /// <param name="lpDefault">欲寫入的內容</param>
        /// <param name="FileName">INI檔案位置</param>
        public long WriteINI(String Section, String AppName, String lpDefault, String FileName)
        {
            // The Win32 call returns nonzero on success and zero on failure, widened to long. A
            // null value deletes the key, and a null key deletes the whole section.
            return WritePrivateProfileString(Section, AppName, lpDefault, FileName);
        }
        /// <summary>
        /// 讀取Stream資料
        /// </summary>
        /// <param name="Section">INI節點名稱</param>
        /// <param name="AppName">INI鍵值</param>
        /// <param name="lpDefault">找不到鍵值的預設值</param>
        /// <param name="stream">欲讀取的Stream</param>
        public String GetINI(String Section, String AppName, String lpDefault, Stream stream)
        {
            // ReVal holds the current section; it starts empty, so keys above the first header
            // match only when Section is empty.
            string ReVal = "";
            // Rewinds first, so the stream must be seekable; the reader is never disposed, which
            // leaves the caller's stream open.
            stream.Seek(0, System.IO.SeekOrigin.Begin);
            StreamReader sr = new StreamReader(stream);
            string temp;
            string LKey, LVal;
            do
            {
                LKey = "";
                LVal = "";
                temp = sr.ReadLine();
                if (temp != null)
                {
                    string LSection = GetSection(temp);
                    if (LSection != "") ReVal = LSection;
                    // A line without '=' yields an empty key, so an empty AppName matches such a
                    // line and returns an empty string.
                    GetValue(temp, out LKey, out LVal);
                    // Both names compare lower-cased and the first match returns, so later
                    // duplicates are ignored. Example: lines "[Net]" and "Port = 80" with Section
                    // "net" and AppName "PORT" give "80".
                    if (ReVal.ToLower().CompareTo(Section.ToLower()) == 0 && LKey.ToLower().CompareTo(AppName.ToLower()) == 0) return LVal;
                }
            } while (temp != null);

            return lpDefault;
        }
        /// <summary>
        /// 取得Section
        /// </summary>
        private string GetSection(string line)
        {
            if (line.Length < 2) return "";
            char[] LCAr = line.ToCharArray();
            // The line must begin with '[' and end with ']' exactly, with no trimming, so leading
            // spaces or a trailing comment make it an ordinary line.
            if (LCAr[0] == '[' && LCAr[LCAr.Length - 1] == ']')
            {
                // Every bracket is removed, not only the outer pair, and inner spaces stay:
                // "[a]b]" becomes "ab", and "[ Net ]" becomes " Net ", which does not match "Net".
                line = line.Replace("[", "");
                line = line.Replace("]", "");
                return line;
            }
            return "";
        }
        /// <summary>
        /// 取得Value值
        /// </summary>
        private void GetValue(string line, out string key, out string value)
        {
            // Splits at the first '=', so "a=b=c" gives key "a" and value "b=c"; both sides are
            // trimmed, and "k=" gives an empty value.
            int Intdx = line.IndexOf("=");
            if (Intdx < 0)
            {
                key = "";
                value = "";
            }
            else
            {
                key = line.Substring(0, Intdx).Trim();
                value = line.Substring(Intdx + 1, line.Length - (Intdx + 1)).Trim();
            }
        }

    }
}
