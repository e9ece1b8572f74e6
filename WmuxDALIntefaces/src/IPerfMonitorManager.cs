/*
 * Declares a performance monitoring model bound to one device, with a settable monitoring site and
 * interval, the available site options, thresholds and a title provider. Raw data, the full raw
 * table and thresholds are fetched asynchronously through ResultCallback, and SetThresholds
 * reports an IUIResponse the same way. SaveToFile and GetFullRawDataTable build delimited text,
 * and both default the delimiter to a tab. Init, ClearData and GetFileName complete the lifecycle.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using System.ComponentModel;
using System.Text;
using LogoFX.Async;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public partial interface IPerfMonitorManager : IModel, INotifyPropertyChanged, IHaveId<int>
    {
        void Init();
        IDevice Device { get; }

        PerfMonSite MonitorSite { get; set; }

        PmInterval Interval { get; set; }

        IPmTitleProvider GetTitleProvider();

        IThresholds Thresholds { get; }

        List<PerfMonSite> AvailablePmOptions { get; }

        bool ConnectedDirectly { get; }

        StringBuilder SaveToFile(string file, string delimeter="\t");

        bool IsThresholdsDirty(IThresholds newIThresholds,bool setRequired=false);

        void GetRawData(ResultCallback<ITableDataList<IPerformanceData>> callback);
        void GetFullRawDataTable(ResultCallback<StringBuilder> callback, string delimeter = "\t");
        void GetThresholds(ResultCallback<IThresholds> callback);
        void SetThresholds(IThresholds newThreasholds,ResultCallback<IUIResponse> callback);
        BLConsts.eMPBLInterrupts ThresholdsInterrupt { get; }

        string GetFileName();
        void ClearData();
    }
}
