/*
 * BTS channel manager that adds a separate common bandwidth list to ChannelManagerCommon and
 * copies it in Clone.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract]
    public class ChannelManagerBts : ChannelManagerCommon, IChannelManagerBts
    {
        public ChannelManagerBts()
        {
            CommonCbwList = new List<IChannelBandwith>();
        }

        public IList<IChannelBandwith> CommonCbwList { get; internal set; }

        /// <summary>
        /// Copies CbwList and CommonCbwList into new lists of the same items and deep-clones each
        /// channel when ChannelsList is set. It shares one CbwAdminStates dictionary with the
        /// source, so adding admin states to either object changes both.
        /// </summary>
        public override IChannelManager Clone()
        {
            return new ChannelManagerBts
            {
                m_cbwList = new List<IChannelBandwith>(CbwList),
                MinFrequency = MinFrequency,
                MaxFrequency = MaxFrequency,
                Resolution = Resolution,
                m_channelBW = ChannelBW,
                NumOfChannels = NumOfChannels,
                m_frequency = Frequency,
                m_channelsList = ChannelsList == null ? null : ChannelsList.Select(a => a.Clone()).ToList(),
                m_bIsACSEnabled = IsAcsEnabled,
                CommonCbwList = CommonCbwList.ToList(),
                _cbwAdminStates = CbwAdminStates,
                ThresholdForScanning = ThresholdForScanning                
            };
        }

    }
}
