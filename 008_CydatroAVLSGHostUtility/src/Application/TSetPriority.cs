/*
 * Reads and changes the priority class of the running process. It calls the Win32 SetPriorityClass
 * and GetPriorityClass on the handle from Process.GetCurrentProcess and passes EPriorityClass
 * values straight through as the raw flags.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics;

namespace Cydatro.AVLS.GHost.Utility.Application
{
    /// <summary>
    /// 設定Process的優先權
    /// </summary>
    /// <reamrks>
    /// 參考 http://msdn.microsoft.com/zh-tw/library/system.diagnostics.processpriorityclass.aspx
    /// </reamrks>
    public class TSetPriority
    {
        #region import API

        [DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern bool SetPriorityClass(IntPtr handle, uint priorityClass);

        [DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern uint GetPriorityClass(IntPtr hProcess);

        #endregion import API

        #region Process priority class mapping

        /// <summary>
        /// The values equal the Win32 priority class flags, so casting to and from uint needs no
        /// translation table.
        /// </summary>
        public enum EPriorityClass
        {
            ABOVE_NORMAL_PRIORITY_CLASS = 0x00008000,
            BELOW_NORMAL_PRIORITY_CLASS = 0x00004000,
            HIGH_PRIORITY_CLASS = 0x00000080,
            IDLE_PRIORITY_CLASS = 0x00000040,
            NORMAL_PRIORITY_CLASS = 0x00000020,
            PROCESS_MODE_BACKGROUND_BEGIN = 0x00100000,
            PROCESS_MODE_BACKGROUND_END = 0x00200000,
            REALTIME_PRIORITY_CLASS = 0x00000100,
        }

        #endregion Process priority class mapping

        #region method
        /// <summary>
        /// 設定當前process的優先權
        /// </summary>
        /// <param name="PriorityClass">優先權</param>
        public static void SetCurrentProcessPriority(EPriorityClass PriorityClass)
        {

            // The bool result is not checked. On failure the cause can be read with
            // Marshal.GetLastWin32Error, because SetLastError is true.
            SetPriorityClass(Process.GetCurrentProcess().Handle, (uint)PriorityClass);

        }

        /// <summary>
        /// 取得當前process的優先權
        /// </summary>
        /// <returns></returns>
        public static EPriorityClass GetCurrentProcessPriority()
        {

            uint mrReturn = GetPriorityClass(Process.GetCurrentProcess().Handle);

            // GetPriorityClass returns 0 on failure, and 0 casts to an EPriorityClass value with
            // no named member.
            return (EPriorityClass)mrReturn;
        }

        #endregion method
    }
}
