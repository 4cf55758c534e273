using System;
using Cydatro.AVLS.GHost.Utility;
using Cydatro.AVLS.GHost.Utility.ByteStr;
namespace Cydatro.AVLS.GHost.Common
{
    /// <summary>
    /// Log Type
    /// </summary>
    public enum ECommServerLogType
    {
        /// <summary>
        /// Ordinal values double as bit positions in the type mask checked by CheckInRule, so new
        /// members belong at the end.
        /// </summary>
        ProcessLog,						// Process monitor Log
        CommunicationLog,				// Receive and send Log
        DeviceCommLog                   // device communication Log
    }
    /// <summary>
    /// Log Level
    /// </summary>
    public enum ECommServerLogLevel
    {
        /// <summary>
        /// Ordinal values double as bit positions in the level mask checked by CheckInRule, so new
        /// members belong at the end.
        /// </summary>
        ProcessMsg,						// program process
        RecordMsg,						// summary information
        ErrorMsg						// abnormal information 
    }

    /// <summary>
    /// TLogRecordInfo class implements the log rules, filter out the log which need to meet the requirements of the log level.
    /// LogNo:logNo for special search
    /// CommServerLogType:specified the special log
    /// CommServerLogLevel:specified the level of the log, now support three levels.
    /// </summary>
    public class TLogRecordInfo
    {
        /// <summary>
        /// Device unitID
        /// </summary>
        private string FUnitID = "";

        /// <summary>
        /// Log's type
        /// </summary>
        private ECommServerLogType FCommServerLogType;

        /// <summary>
        /// log's level
        /// </summary>
        private ECommServerLogLevel FCommServerLogLevel;

        /// <summary>
        /// logs No.
        /// </summary>
        private int FLogNo;

        #region property UnitID
        /// <summary>
        /// Device unitID
        /// </summary>
        public string UnitID
        {
            // Starts as an empty string, and the constructor never sets it.
            get { return FUnitID; }
            set { FUnitID = value; }
        }
        #endregion

        #region property ECommServerLogType
        /// <summary>
        /// Log's type
        /// </summary>
        public ECommServerLogType CommServerLogType
        {
            get { return FCommServerLogType; }
            set { FCommServerLogType = value; }
        }
        #endregion

        #region property ECommServerLogLevel
        /// <summary>
        /// log's level
        /// </summary>
        public ECommServerLogLevel CommServerLogLevel
        {
            get { return FCommServerLogLevel; }
            set { FCommServerLogLevel = value; }
        }
        #endregion

        #region property LogNo
        /// <summary>
        /// logs No
        /// </summary>
        public int LogNo
        {
            get { return FLogNo; }
            set { FLogNo = value; }
        }
        #endregion


        /// <summary>
        /// TLogRecordInfo Constructor
        /// </summary>
        /// <param name="CommServerLogType"></param>
        /// <param name="CommServerLogLevel"></param>
        /// <param name="LogNo"></param>
        public TLogRecordInfo(ECommServerLogType CommServerLogType, ECommServerLogLevel CommServerLogLevel, int LogNo)
        {
            //set log's type
            FCommServerLogType = CommServerLogType;
            //set log's level
            FCommServerLogLevel = CommServerLogLevel;
            //set log's No.
            FLogNo = LogNo;
        }

        /// <summary>
        /// check the log's type and log's level if meets the requirement
        /// Judge whether the required log will meet the requirements
        /// </summary>
        /// <param name="CommServerLogType"></param>
        /// <param name="ECommServerLogLevel"></param>
        /// <returns></returns>
        public bool CheckInRule(int CommServerLogType, int ECommServerLogLevel)
        {
            // The type's ordinal is used as a bit position in the type mask, so ProcessLog tests
            // bit 0, CommunicationLog bit 1 and DeviceCommLog bit 2; reordering the enum changes
            // which mask bit applies.
            int CServerLogType = TByteArray.GetBitFromValue(CommServerLogType, (int)FCommServerLogType, 1);
            // The level ordinal selects the bit in the level mask the same way, ProcessMsg 0,
            // RecordMsg 1, ErrorMsg 2. For example, a level mask of 6 passes RecordMsg and
            // ErrorMsg but drops ProcessMsg.
            int CServerLogLevel = TByteArray.GetBitFromValue(ECommServerLogLevel, (int)FCommServerLogLevel, 1);
            // Both the type bit and the level bit must be set; a mask of zero on either side
            // rejects every entry.
            if ((CServerLogType == 1) && (CServerLogLevel == 1)) return true;
            else return false;
        }
    }
}
