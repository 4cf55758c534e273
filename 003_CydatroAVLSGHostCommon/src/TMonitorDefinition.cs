/*
 * Holds fixed text keys that name monitored quantities: buffer and database counters, device
 * traffic, geocoding lookups, device connection state and acknowledgement delay. Each field is a
 * static string, and a field's value is its key text.
 */
namespace Cydatro.AVLS.GHost.Common
{
    /// <summary>
    /// there are some monitor items in GPRSCommServer.
    /// </summary>
    public static class TMonitorDefinition
    {
        // these are basic monitor items
        public static string BufferCount = "BufferCount";
        public static string MaxBufferSize = "MaxBufferSize";
        public static string DBWrite = "DBWrite";
        public static string DBFail = "DBFail";
        public static string DBWorkQueue = "DBWorkQueue";
        public static string DBBackupQueue = "DBBackupQueue";
        public static string DeviceCommPackageInput = "DeviceCommPackageInput";
        public static string DeviceCommInput = "DeviceCommInput";
        public static string DeviceCommOutput = "DeviceCommOutput";

        // these are monitor items about GeoCoding
        public static string WebGeoCodingObjCount = "GeoCodingObjCount";
        /// <summary>
        /// The Web-prefixed fields hold values without that prefix. For example,
        /// WebGeoCodingSearchCount holds GeoCodingSearchCount.
        /// </summary>
        public static string WebGeoCodingSearchCount = "GeoCodingSearchCount";
        public static string WebGeoCodingCacheCount = "GeoCodingCacheCount";
        /// <summary>
        /// These values keep the TGeoSearch prefix, so they never equal the Web-prefixed geocoding
        /// keys above.
        /// </summary>
        public static string TGeoSearchGeoCodingObjCount = "TGeoSearchGeoCodingObjCount";
        public static string TGeoSearchGeoCodingSearchCount = "TGeoSearchGeoCodingSearchCount";
        public static string TGeoSearchGeoCodingCacheCount = "TGeoSearchGeoCodingCacheCount";

            // these are monitor items about device state
        public static string OnLineCount = "OnLineCount";
        public static string OffLineCount = "OffLineCount";
        public static string UnRegisteredCount = "UnRegisteredCount";

        public static string ACKDelayTime = "ACKDelayTime";

    }
}
