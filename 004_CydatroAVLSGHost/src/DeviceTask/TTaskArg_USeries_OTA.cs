/*
 * Argument bundle for an over-the-air update of a U-series device. It holds the FTP server, port,
 * user name, password, file name, file size and a Pogress value. All of them are fixed at
 * construction and exposed read-only.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceTask
{
    public class TTaskArg_USeries_OTA : TaskArg
    {
        private String FFTPAddress;
        private Int32 FPort;
        private String FUserName;
        private String FPassword;
        private String FFileName;
        private Int32 FFileSize;
        private Int32 FPogress;
        public String FTPAddress { get { return FFTPAddress; } }
        public String UserName { get { return FUserName; } }
        public String Password { get { return FPassword; } }
        public String FileName { get { return FFileName; } }
        public Int32 FileSize { get { return FFileSize; } }
        public Int32 Port { get { return FPort; } }
        public Int32 Pogress { get { return FPogress; } }
        public TTaskArg_USeries_OTA(String FTPAddress,Int32 Port, String UserName, String Password, String FileName, Int32 FileSize,Int32 Pogress)
        {
            // Marks the argument as USeries_OTA so that a consumer can recognise it through
            // TaskArg.TaskType before casting; no value is checked, so null strings and negative
            // sizes are stored as given.
            FTaskType = ETaskType.USeries_OTA;
            FFTPAddress = FTPAddress;
            FUserName = UserName;
            FPassword = Password;
            FFileName = FileName;
            FFileSize = FileSize;
            FPort = Port;
            FPogress = Pogress;
        }
    }
}
