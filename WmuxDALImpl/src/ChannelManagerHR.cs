/*
 * High-resolution channel manager that keeps channels as plain frequency values rather than
 * channel objects, with a separate dynamic list. ChannelsList and DynamicChannelsList are not
 * DataMembers, so the data contract serializer skips them.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract]
    public class ChannelManagerHR : CChannelManager, IChannelManagerHR
    {
        #region Properties
        public IList<double> ChannelsList { get; set; }
        public IList<double> DynamicChannelsList { get; set; }
        #endregion

        public ChannelManagerHR()
        {
            DynamicChannelsList = new List<double>();
        }

        /// <summary>
        /// Scales minFreq and maxFreq by 1000 but adds freqResolution unscaled, with both ends
        /// inclusive: 5, 5.5 and 250 give 5000, 5250 and 5500. freqResolution must be positive, or
        /// the loop never ends.
        /// </summary>
        public static IList<double> BuildChannelsList(double minFreq,
                                                      double maxFreq,
                                                      double freqResolution)
        {
            IList<double> list = new List<double>();
            minFreq = minFreq * 1000;
            maxFreq = maxFreq * 1000;

            for (double i = minFreq; i <= maxFreq; i += freqResolution)
            {
                list.Add(i);
            }
            return list;
        }

        /// <summary>
        /// ChannelsList must not be null, as ToList throws on null; both lists are copied into new
        /// lists.
        /// </summary>
        public override IChannelManager Clone()
        {
            return new ChannelManagerHR
                {
                    m_cbwList = new List<IChannelBandwith>(CbwList),
                    MinFrequency = MinFrequency,
                    MaxFrequency = MaxFrequency,
                    Resolution = Resolution,
                    m_channelBW = ChannelBW,
                    m_frequency = Frequency,
                    ChannelsList = ChannelsList.ToList(),
                    DynamicChannelsList = new List<double>(DynamicChannelsList),
                    ThresholdForScanning = ThresholdForScanning
                };
        }
    }
}
