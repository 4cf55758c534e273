/*
 * Abstract task for collecting camera data in packages: it records camera ID, total length,
 * package number and package length, and gathers the bytes in a MemoryStream.
 */
using System;
using System.IO;
using Cydatro.AVLS.GHost.DeviceMsgParser;

namespace Cydatro.AVLS.GHost.DeviceTask
{
    public abstract class TTask_CCD : TTask
    {
        protected byte FCameraID;
        protected ushort FTotalDataLength;
        protected ushort FPackageNumber;
        protected ushort FPackageDataLength;
        protected MemoryStream FCCDbuf;


        public UInt16 TotalDataLength { get { return FTotalDataLength; } }
        public UInt16 PackageNumber { get { return FPackageNumber; } }
        public UInt16 PackageDataLength { get { return FPackageDataLength; } }
        /// <summary>
        /// Reads the stream's length, so a subclass must have set FCCDbuf first; the constructor
        /// here only sets the task type.
        /// </summary>
        public long CurrentDataLength { get { return CCDbuf.Length; } }
        public MemoryStream CCDbuf { get { return FCCDbuf; } }

        public TTask_CCD()
        { 
            FTaskType = ETaskType.TaskCDD;
        }
    }
}
