/*
 * High-resolution BTS channel manager: ChannelManagerHR plus a common bandwidth list that its own
 * Clone copies.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract]
    public class ChannelManagerBtsHR : ChannelManagerHR, IChannelManagerBtsHR
    {
        public ChannelManagerBtsHR()
        {
            CommonCbwList = new List<IChannelBandwith>();
        }
        public IList<IChannelBandwith> CommonCbwList { get; internal set; }

        /// <summary>
        /// ChannelsList must not be null here, since ToList throws on null. ThresholdForScanning
        /// and DynamicChannelsList are not copied, so the clone keeps 0 and the empty list from its
        /// constructor.
        /// </summary>
        public override IChannelManager Clone()
        {
            return new ChannelManagerBtsHR
            {
                m_cbwList = new List<IChannelBandwith>(CbwList),
                MinFrequency = MinFrequency,
                MaxFrequency = MaxFrequency,
                Resolution = Resolution,
                m_channelBW = ChannelBW,
                m_frequency = Frequency,
                ChannelsList = ChannelsList.ToList(),
                CommonCbwList = CommonCbwList.ToList()
            };
        }
    }
}
