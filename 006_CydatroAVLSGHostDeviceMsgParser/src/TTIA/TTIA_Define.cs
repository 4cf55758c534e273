/*
 * Lists the TTIA header, message and request kinds; message types come in pairs, with each request
 * followed by its Back reply at the next value.
 */
namespace Cydatro.AVLS.GHost.DeviceMsgParser.TTIA
{
    public enum EHeadeType
    {
        none,
        TTIA_GPRS,
        TTIA_SMS,
        TTIA_Console,
        TTIA_System
    }

    public enum EMsgType
    {
        /// <summary>
        /// There is no none member, so default(EMsgType), which is 0, is TTIA_Register.
        /// </summary>
        TTIA_Register,
        TTIA_RegisterBack,
        TTIA_ModifyPath,
        TTIA_ModifyPathBack,
        TTIA_RegularReport,
        TTIA_RegularReportBack,
        TTIA_Notefication,
        TTIA_NoteficationBack,
        TTIA_Event,
        TTIA_EventBack,
        TTIA_Shutdown,
        TTIA_ShutdownBack,
        /// <summary>
        /// 0xf0 is 240, so the last two pairs take 240 to 243, while the first six pairs take 0 to
        /// 11.
        /// </summary>
        TTIA_ErrorReport = 0xf0,
        TTIA_ErrorReportBack,
        TTIA_ODReport,
        TTIA_ODReportBack
    }

    public enum ERequestType
    {
        none,
        Query,
        Setting
    }
}
