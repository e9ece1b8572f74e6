/*
 * Read-only UL and DL throughput figures held as doubles: current, raw, maximum, limited, limited
 * peak and estimated. It also has an integer capacity limit and an integer TxOpMode.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IThroughput : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        double ULThroughput { get; }
        double DLThroughput { get; }
        /// <summary>
        /// The raw, maximum and estimated figures are separate properties, so a caller picks the
        /// variant it needs rather than deriving one from another.
        /// </summary>
        double ULThroughputRaw { get; }
        double DLThroughputRaw { get; }
        double ULMaxThroughput { get; }
        double DLMaxThroughput { get; }
        double LimitedULThroughput { get; }
        double LimitedDLThroughput { get; }
        double LimitedPeakULThroughput { get; }
        double LimitedPeakDLThroughput { get; }
        int CapacityLimit { get; }
        int TxOpMode { get; }

        double ULThroughputEst { get; }
        double DLThroughputEst { get; }
    }
}
