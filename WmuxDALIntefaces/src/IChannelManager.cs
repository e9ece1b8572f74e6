/*
 * Holds channel settings as an observable, cloneable model: frequency range, resolution, current
 * frequency, channel bandwidth, scanning threshold and the bandwidth entries, each of which holds
 * its own channel list.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IChannelManager : LogoFX.Data.IModel, IClonable<IChannelManager>
    {
        #region Properties

        double MinFrequency { get; set; }

        double MaxFrequency { get; set; }

        double Resolution { get; set; }

        double Frequency { get; set; }

        int ChannelBW { get; set; }
        
        int ThresholdForScanning { get; set; }
        
        IList<IChannelBandwith> CbwList { get; set; }

        #endregion Properties
    }
}
