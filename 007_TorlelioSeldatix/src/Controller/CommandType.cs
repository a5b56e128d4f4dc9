/*
 * Declares three plain enumerations, for command kinds, connection kinds and controller kinds.
 * None of them sets explicit values, so each member's number is its position in the declaration,
 * counted from zero.
 */
namespace Torlelio.Seldatix.Controller
{
    /// <summary>
    /// Members run from AdminAlarms = 0 to OutputVariableCycles = 26, so inserting or reordering a
    /// member shifts every later value.
    /// </summary>
    public enum CommandType
    {
        AdminAlarms,
        AdminConfigure,
        AdminDiagnostic,
        AdminEnable,
        AdminIDs,
        AdminLogin,
        AdminResetAlarms,
        AdminTimeAndDate,
        AdminUpgrade,
        BrowserSelector,
        CommunicationsConfigure,
        CommunicationsDiagnostic,
        CommunicationsKeypressLog,
        CommunicationsLog,
        CommunicationsModemConfigure,
        CommunicationsStreaming,
        InputAlarms,
        InputConfigure,
        InputDiagnostic,
        InputLevelCalibrate,
        OutputAlarms,
        OutputConfigure,
        OutputDiagnostic,
        OutputEvents,
        OutputFeedVerify,
        OutputSetup,
        OutputVariableCycles
    }

    public enum ConnectionType
    {
        Serial,
        Modem,
        TCPIP,
        PPP
    }

    public enum ControllerType
    {
        SmartFlex,
        SmartAS,
        Multiflex,
        SmartSeries,
        Aegis,
        DCM,
        ProMix
    }
}
