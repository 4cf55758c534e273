using System;
using System.Runtime.InteropServices;


namespace Cydatro.AVLS.GHost.Utility.Power
{
    /// <summary>
    /// 開關機控制
    /// </summary>
    public class TPowerControl
    {
        /// <summary>
        /// 待執行的事件
        /// </summary>
        /// <remarks>
        /// 用於設定取消關機
        /// </remarks>
        public static string eventStr = "";

        /// <summary>
        /// 待執行事件的執行時間
        /// </summary>
        public static DateTime eventTime;

        /// <summary>
        /// Pack = 1 keeps the layout of TOKEN_PRIVILEGES with a single entry: 4 + 8 + 4 = 16 bytes,
        /// with no padding.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        internal struct TokPriv1Luid
        {
            public int Count;
            public long Luid;
            public int Attr;
        }

        internal const int SE_PRIVILEGE_ENABLED = 0x00000002;
        internal const int TOKEN_QUERY = 0x00000008;
        internal const int TOKEN_ADJUST_PRIVILEGES = 0x00000020;
        internal const string SE_SHUTDOWN_NAME = "SeShutdownPrivilege";

        internal const int EWX_LOGOFF = 0;
        internal const int EWX_SHUTDOWN = 0x00000001;
        internal const int EWX_REBOOT = 0x00000002;
        internal const int EWX_FORCE = 0x00000004;
        internal const int EWX_POWEROFF = 0x00000008;
        internal const int EWX_FORCEIFHUNG = 0x00000010;

        #region IMPORT APIs

        /// <summary>
        /// Retrieves a pseudo handle for the current process.
        /// </summary>
        /// <returns></returns>
        [DllImport("kernel32.dll", ExactSpelling = true)]
        internal static extern IntPtr GetCurrentProcess();

        /// <summary>
        /// Opens the access token associated with a process.
        /// </summary>
        /// <param name="h"></param>
        /// <param name="acc"></param>
        /// <param name="phtok"></param>
        /// <returns></returns>
        [DllImport("advapi32.dll", ExactSpelling = true, SetLastError = true)]
        internal static extern bool OpenProcessToken(IntPtr h, int acc, ref IntPtr
     phtok);

        /// <summary>
        /// Retrieves the locally unique identifier (LUID) used on a specified system to locally 
        /// represent the specified privilege name.
        /// </summary>
        /// <param name="host"></param>
        /// <param name="name"></param>
        /// <param name="pluid"></param>
        /// <returns></returns>
        [DllImport("advapi32.dll", SetLastError = true)]
        internal static extern bool LookupPrivilegeValue(string host, string name, ref long pluid);

        /// <summary>
        /// Enables or disables privileges in a specified access token. 
        /// </summary>
        /// <param name="htok"></param>
        /// <param name="disall"></param>
        /// <param name="newst"></param>
        /// <param name="len"></param>
        /// <param name="prev"></param>
        /// <param name="relen"></param>
        /// <returns></returns>
        [DllImport("advapi32.dll", ExactSpelling = true, SetLastError = true)]
        internal static extern bool AdjustTokenPrivileges(IntPtr htok, bool disall, ref
     TokPriv1Luid newst, int len, IntPtr prev, IntPtr relen);

        /// <summary>
        /// Logs off the interactive user, shuts down the system, or shuts down and restarts the system.
        /// </summary>
        /// <param name="flg"></param>
        /// <param name="rea"></param>
        /// <returns></returns>
        [DllImport("user32.dll", ExactSpelling = true, SetLastError = true)]
        internal static extern bool ExitWindowsEx(int flg, int rea);

        #endregion IMPORT APIs

        /// <summary>
        /// 執行 Shutdown privilege
        /// </summary>
        /// <param name="flg"></param>
        private static void DoExitWin(int flg)
        {
            bool ok;
            TokPriv1Luid tp;
            IntPtr hproc = GetCurrentProcess();
            IntPtr htok = IntPtr.Zero;
            // TOKEN_ADJUST_PRIVILEGES is needed to enable the privilege below; TOKEN_QUERY is
            // requested with it.
            ok = OpenProcessToken(hproc, TOKEN_ADJUST_PRIVILEGES | TOKEN_QUERY, ref htok);
            tp.Count = 1;
            tp.Luid = 0;
            tp.Attr = SE_PRIVILEGE_ENABLED;
            // A null host looks up the shutdown privilege's LUID on the local machine.
            ok = LookupPrivilegeValue(null, SE_SHUTDOWN_NAME, ref tp.Luid);
            // ExitWindowsEx shutdown and reboot require SeShutdownPrivilege to be enabled in the
            // caller's token. A zero length and null pointers ask for no previous state back.
            ok = AdjustTokenPrivileges(htok, false, ref tp, 0, IntPtr.Zero, IntPtr.Zero);
            // Each result is overwritten by the next, and the method returns no status to callers.
            ok = ExitWindowsEx(flg, 0);
        }

        #region method

        /// <summary>
        /// 重新開機
        /// </summary>
        public static void Reboot()
        {
            // EWX_FORCE ends applications without asking them to save.
            DoExitWin(EWX_FORCE | EWX_REBOOT);
        }

        /// <summary>
        /// 關機
        /// </summary>
        public static void PowerOff()
        {
            DoExitWin(EWX_FORCE | EWX_POWEROFF);
        }

        /// <summary>
        /// 登出
        /// </summary>
        public static void LogoOff()
        {
            // EWX_LOGOFF is 0, so this passes EWX_FORCE alone.
            DoExitWin(EWX_FORCE | EWX_LOGOFF);
        }
        #endregion method


        /// <summary>
        /// 電腦被觸發后的待執行的動作
        /// </summary>
        public static void ComputerControl()
        {
            // Acts only once eventTime is now or past. An unset eventTime is DateTime.MinValue, so
            // the check always passes.
            if ((System.DateTime.Now - eventTime).TotalSeconds >= 0)
            {
                // eventStr must match a case exactly. An empty or other string does nothing.
                switch (eventStr)
                {
                    case "關機":
                        //關機
                        TPowerControl.PowerOff();
                        break;
                    case "重開":
                        //重開
                        TPowerControl.Reboot();
                        break;
                    // This case clears the pending event without shutting down or logging off.
                    case "取消":
                        eventStr = "";
                        break;
                }
            }
        }
    }
}
