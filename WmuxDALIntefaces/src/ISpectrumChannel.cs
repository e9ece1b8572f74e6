/*
 * Describes one spectrum chart channel as a bindable model. It holds current, average and maximum
 * readings, a frequency, display texts, and scan, CAC, radar and availability flags, where CAC and
 * radar each pair with their own DateTime timestamp.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISpectrumChannel : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        double CurrentValue { get; set; }
        double AverageValue { get; set; }
        double MaxValue { get; set; }
        bool IsAcs { get; set; }
        DateTime TimeStamp { get; set; }
        double Frequency { get; set; }
        string Text { get; set; }
        string AvgText { get; set; }
        bool IsScanned { get; set; }
        bool CacPerformed { get; set; }
        DateTime LastCacTimeStamp { get; set; }
        bool IsRadarDetected { get; set; }
        DateTime RadarDetectedTimeStamp { get; set; }
        bool IsAvailable { get; set; }

        double MaxBtsRss { get; set; }
    }
}
