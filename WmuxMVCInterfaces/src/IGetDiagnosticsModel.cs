/*
 * Diagnostics model contract: the adapter passed to SetController exposes ResponseData for
 * returning a step's text and success flag, there is one request method per diagnostics step, and
 * cancellation is queried with OperationCancelled and reset with ClearCancelled. A separate
 * collector builds monitor output one row at a time, along with its title.
 */
namespace WmuxMVCInterfaces
{
    using System;
    using WmuxCommonCS;

    public interface IGetDiagnosticsModel : IDisposable
    {
        void SetController(IGetDiagnosticsModelAdapter p_controller);
        bool OperationCancelled(bool p_forceCancel);
        void ClearCancelled();
        void SystemDataRequested();
        void LinkDataRequested();
        void EventLogsRequested(ICollectData m_frmLogger);
        void SitesDataRequested();
        void SpectrumDataRequested();
        void MonitorDataRequested(int p_monitorInterval);
        void PMDataRequested();
        void ActiveAlarmsDataRequested();
        void HssEthernetDataRequested();
    }

    public interface IMonitorDataCollectorModel
    {
        System.Text.StringBuilder CollectOneRowMonitor();
        string GetMonitorTitle();
    }
}
