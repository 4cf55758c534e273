/*
 * Sets the machine's local clock from a DateTime. It fills a SYSTEMTIME-shaped struct, calls
 * SetLocalTime from Kernel32 and returns that call's success flag.
 */
using System;
using System.Runtime.InteropServices;

namespace Cydatro.AVLS.GHost.Utility.Application
{
    /// <summary>
    /// 設定系統時間
    /// </summary>
    public static class TSysTime
    {
        /// <summary>
        /// Sequential layout with eight ushort fields in this order matches the Win32 SYSTEMTIME
        /// structure passed by reference.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct SSystemTime
        {
            public ushort Year;
            public ushort Month;
            public ushort DayOfWeek;
            public ushort Day;
            public ushort Hour;
            public ushort Minute;
            public ushort Second;
            public ushort Miliseconds;
        }

        [DllImport("Kernel32.dll")]
        private static extern bool SetLocalTime(
            ref SSystemTime SysTime);

        /// <summary>
        /// 設定系統時間
        /// </summary>
        /// <param name="Time">時間物件</param>
        /// <returns>true:成功</returns>
        public static bool SetSystemTime(System.DateTime Time)
        {
            // DayOfWeek and Miliseconds stay zero, so the sub-second part of Time is dropped.
            // Time.Year always lies between 1 and 9999, so it fits a ushort.
            SSystemTime st = new SSystemTime();

            st.Year = Convert.ToUInt16(Time.Year);
            st.Month = Convert.ToUInt16(Time.Month);
            st.Day = Convert.ToUInt16(Time.Day);
            st.Hour = Convert.ToUInt16(Time.Hour);
            st.Minute = Convert.ToUInt16(Time.Minute);
            st.Second = Convert.ToUInt16(Time.Second);

            // Returns false on failure, for example when the process lacks the right to change the
            // system time.
            return SetLocalTime(ref	st);
        }
    }



}
