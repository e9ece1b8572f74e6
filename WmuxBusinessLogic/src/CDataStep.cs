// Missing piece of the project, written from its caller (CGetDiagnosticsModel): the steps of the
// diagnostics report under the names the model gives them; the values are those of the MVC
// contract's eSteps (024), which the controller and the form receive as the step number.
using WmuxMVCInterfaces;

namespace WmuxBusinessLogic
{
    internal enum CDataStep
    {
        eSystem = eSteps.SystemData,
        eLog = eSteps.EventLog,
        eHistoryEvents = eSteps.EventLog,
        eLink = eSteps.LinkStatistics,
        eSite = eSteps.SiteConfig,
        eAA = eSteps.ActiveAlarms,
        eActiveAlarms = eSteps.ActiveAlarms,
        ePM = eSteps.PerfMonitor,
        eMonitor = eSteps.Monitor,
        eSpectrum = eSteps.Spectrum,
        eHssEthernet = eSteps.HssEthernet,
        eHssEthDiscovery = eSteps.HssEthernet
    }
}
