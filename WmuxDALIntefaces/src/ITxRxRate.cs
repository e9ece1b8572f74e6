/*
 * Read-only Tx and Rx rates held as strings, in frames and in bytes, for the total and for LAN1
 * and LAN2 separately, plus an integer Rfd.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ITxRxRate : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        String TxRateFrames { get; }
        String RxRateFrames { get; }
        String TxRateBytes { get; }
        String RxRateBytes { get; }

        String TxRateFramesLan1 { get; }
        String RxRateFramesLan1 { get; }
        String TxRateBytesLan1 { get; }
        String RxRateBytesLan1 { get; }

        String TxRateFramesLan2 { get; }
        String RxRateFramesLan2 { get; }
        String TxRateBytesLan2 { get; }
        String RxRateBytesLan2 { get; }

        int Rfd { get; }

        /// <summary>
        /// Every rate property is get-only, so this is the one member here that takes new rate
        /// values, copied in from another ITxRxRate.
        /// </summary>
        void UpdateData(ITxRxRate other);

    }
}
