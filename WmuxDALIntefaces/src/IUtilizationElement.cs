/*
 * Contracts for sector utilization. One is an element with current allocation, up and down history
 * for charts, pause and running flags, and chart axis scaling. The other holds per-device traffic
 * and relative allocation values in each direction.
 */
using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;
using WmuxDALIntefaces.DebugTools;

namespace WmuxDALIntefaces
{
    public interface IUtilizationElement : IModel, INotifyPropertyChanged, IHaveId<int>
    {
        List<IAiuAllocationData> SectorAllocation { get; }
        List<IAiuAllocationHistoryChart> SectorHistoryUp { get; }
        List<IAiuAllocationHistoryChart> SectorHistoryDown { get; }
        /// <summary>
        /// IsPaused and IsMonitorRunning are settable from outside, unlike the read-only update
        /// flags.
        /// </summary>
        bool IsPaused { get; set; }
        bool UpdatedSectorUp { get; }
        bool UpdatedSectorDown { get; }
        bool IsMonitorRunning { get; set; }
        int AxisYTrafficMax { get; }
        int AxisYTrafficInterval { get; }
        void ClearHistory();
        void ClearAll();
    }

    public interface IUtilizationDeviceData
    {
        double TrafficUp { get; }
        double TrafficDown { get; }
        double SectorRelUp { get; }
        double SectorRelDown { get; }
        double AllocRelUp { get; }
        double AllocRelDown { get; }
    }
}
