/*
 * Holds the initial values of a BTS wizard: sector ID, name, location and link password; a channel
 * bandwidth dictionary keyed by int, with the current channel and bandwidth; IP address, subnet
 * mask and gateway; and the antenna and power settings. Transmit power, antenna gain and cable
 * loss each come as a min, max and current triple, while antenna type and MaxEIRP stand alone.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IBtsWizard
    {
        #region Properties

        // Common
        string SectoIdInitial { get; set; }

        string SectorNameInitial { get; set; }

        string LocationInitial { get; set; }

        string LinkPasswordInitial { get; set; }

        // Channel and Bw
        Dictionary<int, IChannelBandwith> CbwDictionary { get; set; }

        double CurrentChannelInitial { get; set; }

        int ChannelBandwidthInitial { get; set; }

        // IP Configuration
        string IpAddressInitial { get; set; }

        string SubnetMaskInitial { get; set; }

        string DefaultGateWayInitial { get; set; }

        // Power
        int AntennaTypeInitial { get; set; }

        int MinTxPowerInitial { get; set; }

        int MaxTxPowerInitial { get; set; }

        int CurrentTxPowerInitial { get; set; }

        int MinAntennaGainInitial { get; set; }

        int MaxAntennaGainInitial { get; set; }

        int CurrentAntennaGainInitial { get; set; }

        int MinCableLossInitial { get; set; }

        int MaxCableLossInitial { get; set; }

        int CurrentCableLossInitial { get; set; }

        int MaxEIRPInitial { get; set; }

        #endregion Properties
    }
}
