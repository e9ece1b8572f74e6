/*
 * Contract the diagnostics view calls into: one request method per step, matching
 * IGetDiagnosticsModel's requests including the monitor interval and the logger source, plus the
 * same cancel query, reset and disposal.
 */
namespace WmuxMVCInterfaces
{
    using System;
    public interface IGetDiagnosticsViewAdapter : IDisposable
    {
        void RequestedPMData();
        void RequestedSpectrumData();
        void RequestedAAData();
        void RequestedMonitorData(int p_monitorInterval);
        void RequestedSitesData();
        void RequestedLinkData();
        void RequestedEventLogsData(ICollectData p_frmLogger);
        void RequestedSystemData();
        void RequestedHssEthernetData();
        bool OperationCancelled(bool p_forceCancel);
        void ClearCancelled();
    }
}
