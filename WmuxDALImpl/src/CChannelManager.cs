/*
 * Serializable, change-notifying model of a channel setup: frequency range and resolution, the
 * selected frequency and channel bandwidth, and the list of available bandwidths. Subclasses reuse
 * the protected fields in their own Clone initializers.
 */
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Runtime.Serialization;
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// KnownType lets the data contract serializer read CBW objects stored in CbwList.
    /// </summary>
    [DataContract(Name = "ChannelManager", Namespace = "")]
    [KnownType(typeof(CBW))]
    public class CChannelManager : Model, IChannelManager
    {
        #region Fields
        protected double m_frequency;
        protected int m_channelBW;
        protected IList<IChannelBandwith> m_cbwList;
        #endregion

        #region ctor
        public CChannelManager()
        {
            m_cbwList = new List<IChannelBandwith>();
        }
        #endregion


        #region IChannelManager Members
        [DataMember]
        public double MinFrequency { get; set; }

        [DataMember]
        public double MaxFrequency { get; set; }

        [DataMember]
        public double Resolution { get; set; }

        [DataMember]
        public double Frequency
        {
            get { return m_frequency; }
            // Raises a change notification on every set, even when the value is unchanged.
            set 
            {
                m_frequency = value;
                OnPropertyChanged(() => this.Frequency);                
            }
        }

        [DataMember]
        public int ChannelBW
        {
            get { return m_channelBW; }
            set 
            {
                // Unlike Frequency, an equal value is ignored and raises no notification.
                if (m_channelBW == value)
                    return;
                m_channelBW = value;
                OnPropertyChanged(() => this.ChannelBW);
            }
        }

        [DataMember]
        public IList<IChannelBandwith> CbwList
        {
            get { return m_cbwList; }
            // Replaces the list reference without a change notification.
            set
            {
                m_cbwList = value;                
            }
        }
        #endregion

        /// <summary>
        /// Has no DataMember attribute, so the data contract serializer leaves it out.
        /// </summary>
        public int ThresholdForScanning { get; set; }

        #region IClonable<IChannelManager> Members
        /// <summary>
        /// The clone gets a new list holding the same bandwidth objects. Fields are set directly,
        /// so no notifications fire, and ThresholdForScanning is not copied and stays 0.
        /// </summary>
        public virtual IChannelManager Clone()
        {
            return new CChannelManager
            {
                m_cbwList = new List<IChannelBandwith>(CbwList),
                MinFrequency = MinFrequency,
                MaxFrequency = MaxFrequency,
                Resolution = Resolution,
                m_channelBW = ChannelBW,
                m_frequency = Frequency
            };
        }
        #endregion
    }
}
