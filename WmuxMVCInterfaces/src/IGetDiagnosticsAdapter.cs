namespace WmuxMVCInterfaces
{
    using System.Threading;
    using WmuxCommonCS;
    using System.Timers;

    public delegate IGetDiagnosticsViewer GetDiagnosticsViewFactory();

    public delegate IGetDiagnosticsModel GetDiagnosticsModelFactory();

    /// <summary>
    /// Diagnostics collection stages, in order; the step number passed with the results is one of
    /// these values.
    /// </summary>
    public enum eSteps
    {
        SystemData, EventLog, LinkStatistics, SiteConfig, ActiveAlarms, PerfMonitor, Monitor, Spectrum, HssEthernet,
        // Names of the steps in 025's diagnostics form.
        SYSTEM_INFO = SystemData, EVENT_LOGS = EventLog, LINK_INFO = LinkStatistics, SITES_INFO = SiteConfig,
        ALARMS_INFO = ActiveAlarms, PM_INFO = PerfMonitor, MONITOR_DATA = Monitor, SPECTRUM_INFO = Spectrum,
        HSS_ETHERNET_INFO = HssEthernet
    }

    /// <summary>
    /// Stage list for the GPS variant of the collection.
    /// </summary>
    public enum eStepsGPS
    {
        e1System, e2Events, e3Sites, e4AA,
        // Names of the steps in 025's diagnostics form (its third step reads the sites).
        SYSTEM_INFO = e1System, EVENT_LOGS = e2Events, MONITOR_DATA = e3Sites, ALARMS_INFO = e4AA
    }

}
