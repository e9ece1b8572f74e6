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
        SystemData, EventLog, LinkStatistics, SiteConfig, ActiveAlarms, PerfMonitor, Monitor, Spectrum, HssEthernet
    }

    /// <summary>
    /// Stage list for the GPS variant of the collection.
    /// </summary>
    public enum eStepsGPS
    {
        e1System, e2Events, e3Sites, e4AA
    }

}
