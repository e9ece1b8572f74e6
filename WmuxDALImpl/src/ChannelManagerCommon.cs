/*
 * Channel manager that turns per-channel strings of '1' and '0' into channel objects, keeps admin
 * states keyed by a bandwidth number, and decides whether ACS is enabled. UpdateAcsState walks the
 * frequency range of the selected bandwidth to build such a string, then passes it to the string
 * overload, which sets IsAcsEnabled. Clone deep-copies bandwidths and channels but shares the
 * admin-state dictionary.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl
{
    [DataContract]
    [KnownType(typeof(CChannel))]
    public class ChannelManagerCommon : CChannelManager, IChannelManagerCommon
    {
        #region Fields
        protected bool m_bIsACSEnabled;
        protected IList<IChannel> m_channelsList;
        protected Dictionary<int, string> _cbwAdminStates;
        #endregion

        private const string CHANNEL_VAL_ENABLED = "1";
        private const char CHANNEL_VAL_ENABLED_CHAR = '1';

        public ChannelManagerCommon()
        {
            _cbwAdminStates = new Dictionary<int, string>();
        }

        #region IChannelManager Members

        /// <summary>
        /// Not a DataMember, and only settable inside the assembly.
        /// </summary>
        public int NumOfChannels { get; internal set; }


        public bool IsAcsEnabled
        {
            get { return m_bIsACSEnabled; }
            set
            {
                m_bIsACSEnabled = value;
                OnPropertyChanged(() => IsAcsEnabled);
            }
        }

        #endregion
        [DataMember]
        public IList<IChannel> ChannelsList
        {
            get { return m_channelsList; }
            set
            {
                m_channelsList = value;
                OnPropertyChanged(() => ChannelsList);
            }
        }

        /// <summary>
        /// Returns null unless the admin state and default strings are non-empty and equal in
        /// length, and the allowability string is empty or of that same length; an empty one counts
        /// every channel as allowed in dual mode. Any exception, such as one from a null argument,
        /// is logged and yields the list built so far, or null if none was created.
        /// </summary>
        public static IList<IChannel> BuildChannelsList(string channelsAdminState,
                                                string channelsDefault,
                                                string channelsAllowabilityStr,
                                                double minFreq,
                                                double freqResolution)
        {
            IList<IChannel> _channelsList = null;
            try
            {
                if (channelsAdminState.Equals(string.Empty) ||
                    channelsDefault.Equals(string.Empty) ||
                    channelsDefault.Length != channelsAdminState.Length)
                    return null;

                if (!channelsAllowabilityStr.Equals(string.Empty) &&
                    channelsAllowabilityStr.Length != channelsAdminState.Length)
                    return null;

                char[] channelAllowabilityArr;
                if (channelsAllowabilityStr.Equals(string.Empty))
                {
                    channelAllowabilityArr = new char[channelsAdminState.Length];
                    for (int i = 0; i < channelsAdminState.Length; i++)
                        channelAllowabilityArr[i] = CHANNEL_VAL_ENABLED_CHAR;
                }
                else
                {
                    channelAllowabilityArr = channelsAllowabilityStr.ToCharArray();
                }

                _channelsList = new List<IChannel>(channelsAdminState.Length);
                char[] channelRecommendArr = channelsDefault.ToCharArray();
                char[] channelAdminStateArr = channelsAdminState.ToCharArray();

                // Frequency advances at every position, including skipped ones, so channel i sits
                // at minFreq + i * freqResolution. Example: admin "101", default "100", minFreq
                // 5000, resolution 5 gives channel 0 at 5000 (recommended) and channel 2 at 5010;
                // position 1 is dropped.
                double freq = minFreq;
                for (int i = 0; i < channelRecommendArr.Length; i++) 
                {

                    // define "Recommended" field and "Allowed" field
                    bool isRecommended = channelRecommendArr[i].ToString().Equals(CHANNEL_VAL_ENABLED);
                    bool isAllowable = channelAdminStateArr[i].ToString().Equals(CHANNEL_VAL_ENABLED);
                    bool isAllowableInDualMode = channelAllowabilityArr[i].ToString().Equals(CHANNEL_VAL_ENABLED);

                    // Build a channel objects only for channels that are enabled in admin state
                    if (isAllowable)
                    {
                        // Only admin-enabled channels are built, and the fourth argument is always
                        // true.
                        _channelsList.Add(new CChannel(i, freq, isRecommended, true, isAllowableInDualMode));
                    }

                    freq = freq + freqResolution;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return _channelsList;
        }

        public Dictionary<int, string> CbwAdminStates
        {
            get { return _cbwAdminStates; }
        }

        /// <summary>
        /// Keys run 1, 2, 3 in list order; calling again on the same object throws, because
        /// Dictionary.Add rejects keys already present.
        /// </summary>
        internal void InitCbwAdminStates(List<string> adminStates)
        {
            int firstIndex = 1;
            adminStates.ForEach(adminState => 
                {
                    _cbwAdminStates.Add(firstIndex++, adminState);
                });
        }

        /// <summary>
        /// The key is the bandwidth type plus one, so types 0 and 2 give keys 1 and 3. adminStates
        /// needs at least as many entries as channelBwType, and a repeated type throws on Add.
        /// </summary>
        internal void InitCbwAdminStates(List<string> adminStates, List<int> channelBwType)
        {
            for (int i = 0; i < channelBwType.Count; i++)
                _cbwAdminStates.Add(channelBwType[i] + 1, adminStates[i]);
        }

        /// <summary>
        /// Builds one character per step from MinFrequency to MaxFrequency: '1' where the selected
        /// bandwidth has an allowable channel at exactly that frequency, '0' otherwise. If no
        /// bandwidth matches ChannelBW, First throws, the error is logged, and the empty string
        /// leaves ACS disabled. Resolution must be positive, or the loop never ends.
        /// </summary>
        public void UpdateAcsState()
        {
            var builder = new StringBuilder();
            try
            {
                // Walk from the minFrequency to maxFrequency
                double freq = MinFrequency;
                double maxFreq = MaxFrequency;
                var curCbwChannelsList = CbwList.First(cbw => cbw.CbwValue.Equals(ChannelBW)).ChannelsList;
                while (freq <= maxFreq)
                {
                    if (curCbwChannelsList.Any(c => c.Value.Equals(freq)))
                    {
                        var currentChannel = curCbwChannelsList.First(c => c.Value.Equals(freq));
                        builder.Append(currentChannel.IsAllowable ? "1" : "0");
                    }
                    else
                    {
                        builder.Append("0");
                    }
                    freq += Resolution;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            String allowableStr = builder.ToString();
            UpdateAcsState(allowableStr);
        }


        public IList<IChannel> DynamicChannelsList { get; set; }


        /// <summary>
        /// ACS is on when the string has at least two '1' characters, found as differing first and
        /// last positions: "0101" gives 1 and 3, so true; "0100" gives 1 and 1, and "000" gives -1
        /// and -1, so false.
        /// </summary>
        public void UpdateAcsState(string allowableStr)
        {
            if (!string.IsNullOrEmpty(allowableStr))
            {
                IsAcsEnabled = !allowableStr.IndexOf(CHANNEL_VAL_ENABLED, StringComparison.Ordinal)
                    .Equals(allowableStr.LastIndexOf(CHANNEL_VAL_ENABLED, StringComparison.Ordinal));
            }
            else
            {
                IsAcsEnabled = false;
            }
        }


        /// <summary>
        /// Unlike the Bts subclass, this clones bandwidth items one by one. Channels are cloned
        /// when present, the admin-state dictionary is shared, and DynamicChannelsList is not
        /// copied.
        /// </summary>
        public override IChannelManager Clone()
        {
            return new ChannelManagerCommon
            {
                m_cbwList = CbwList.Select(cbw => cbw.Clone()).ToList(),
                MinFrequency = MinFrequency,
                MaxFrequency = MaxFrequency,
                Resolution = Resolution,
                m_channelBW = ChannelBW,
                NumOfChannels = NumOfChannels,
                m_frequency = Frequency,
                m_channelsList = ChannelsList != null ? ChannelsList.Select(a => a.Clone()).ToList() : null,
                m_bIsACSEnabled = IsAcsEnabled,
                _cbwAdminStates = CbwAdminStates,
                ThresholdForScanning = ThresholdForScanning
            };
        }
    }
}
