/*
 * Converts a long path to its short form through the ANSI GetShortPathNameA call, using a
 * 255-character buffer.
 */
using System;
using System.Text;

namespace Cydatro.AVLS.GHost.Utility.IO
{
    public static class TIO
    {
        /// <summary>
        /// 取得短檔名稱（避免空格）
        /// </summary>
        /// <param name="sLongFileName">原檔名</param>
        /// <returns>短檔名</returns>
        public static string GetShortName(string sLongFileName)
        {
            Int64 iReturn = 0;
            StringBuilder sShortName = new StringBuilder(255);
            // The return count is ignored, so a failure such as a missing path is not reported to
            // the caller as an error.
            iReturn = GetShortPathName(sLongFileName, sShortName, 255);
            return sShortName.ToString();
        }

        [System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "GetShortPathNameA")]
        private static extern Int32 GetShortPathName(String lpszLongPath, StringBuilder lpszShortPath, Int32 cchBuffer);
    }
}
