/*
 * Holds one spectrum chart's channel list together with its working frequency, CBW values, title
 * and high-resolution flag. The list can be replaced through the setter, emptied with
 * ClearChannels, extended with AddChannelsRange, or copied out through CloneChannels.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISpectrumChart : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        List<ISpectrumChannel> Channels { get; set; }
        void ClearChannels();
        void AddChannelsRange(List<ISpectrumChannel> channelsList);
        double WorkingFrequency { get; set; }
        List<ISpectrumChannel> CloneChannels();
        double CBW { get; set; }
        double CBWHeight { get; set; }
        string Title { get; set; }
        bool IsHighResolution { get; set; }
    }
}
