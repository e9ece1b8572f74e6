/*
 * Adds a channel count, an ACS flag, a channel list and admin-state strings per bandwidth, and
 * updates ACS state with or without an allowable-channels string.
 */
using System;
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IChannelManagerCommon : IChannelManager
    {
        int NumOfChannels { get; }

        bool IsAcsEnabled { get; set; }

        IList<IChannel> ChannelsList { get; set; }

        Dictionary<int, String> CbwAdminStates { get; }

        void UpdateAcsState(string allowableStr);

        void UpdateAcsState();
    }
}
