/*
 * Arguments for a firmware update, given either as a file path or as an array of data strings,
 * plus an address offset; SourceType records which constructor was used.
 */
using System;

namespace Cydatro.AVLS.GHost.DeviceTask
{
    public class TaskArg_FirmwareUpdate : TaskArg
    {
        public enum ESourceType
        { 
            FilePath,
            BinaryData
        }
        private ESourceType FSourceType;
        private string FFirmwarePath = "";
        private int FAddressOffset = 0;
        private String[] FFirmwareData = null;

        public TaskArg_FirmwareUpdate(string path, int aAddressOffset) 
        {
            FTaskType = ETaskType.UpdateFirmware;
            // Built from a path, FirmwareData stays null, so consumers must check SourceType
            // before reading it.
            FFirmwarePath = path;     
            FAddressOffset = aAddressOffset;
            FSourceType = ESourceType.FilePath;
        }
        public TaskArg_FirmwareUpdate(String[] FirmwareData, int aAddressOffset)
        {
            FTaskType = ETaskType.UpdateFirmware;
            FAddressOffset = aAddressOffset;
            // Built from data, FirmwarePath stays the empty string it was initialised to.
            FFirmwareData = FirmwareData;
            FSourceType = ESourceType.BinaryData;
        }

        public string FirmwarePath
        {
            get { return FFirmwarePath; }
        }

        public int AddressOffset
        {
            get { return FAddressOffset; }
        }

        public String[] FirmwareData
        {
            get { return FFirmwareData; }
        }

        public ESourceType SourceType
        {
            get { return FSourceType; }
        }
    }
}
