/*
 * Performance-monitor part: start, request data, pause by flag, stop, and an event carrying the
 * manager whose counters changed.
 */
using System;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public partial interface IPerfMonitorManager : IModel, IHaveId<int>
    {
        event Action<IPerfMonitorManager> AgrCounterUpdated;
        void StartMonitoringProcess();
        void RequestMonitoringData();
        void PauseMonitoring(bool isPause);
        void StopMonitoring();        
    }
}
