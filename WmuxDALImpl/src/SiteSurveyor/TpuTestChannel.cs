/*
 * Turns a string of per-channel '1'/'0' flags into test channels spaced a fixed step apart, and
 * builds channel mask strings with one character per channel in that same order. The constructor
 * fixes the full channel list once. SetChannel and SetChannelIndex then rewrite each channel's
 * State and read it back as the mask, while SetEnableAll builds an all-'1' mask without touching
 * State.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace WmuxDALImpl.SiteSurveyor
{
    class TpuTestChannelBandwidth
    {
        /// <summary>
        /// Holds every channel, allowed or not, so that mask strings keep one character per input
        /// flag while Channels lists only the allowed ones.
        /// </summary>
        private readonly List<TpuTestChannel> _internalChannels;

        public List<TpuTestChannel> Channels { get; private set; }

        public TpuTestChannelBandwidth(int minFreq, int resolution, string channelsAllowability)
        {
            int i = 0;
            _internalChannels = new List<TpuTestChannel>();
            foreach (char ch in channelsAllowability.ToList())
            {
                // Example: minFreq 5000, resolution 5 and flags "0110" give 5000, 5005, 5010 and
                // 5015, with only 5005 and 5010 allowed; any character other than '1' counts as
                // not allowed.
                int channelValue = minFreq + resolution * i;
                var isAllowed = ch.Equals('1');
                var testChannel = new TpuTestChannel(channelValue, isAllowed);
                _internalChannels.Add(testChannel);
                i++;
            }

            Channels = _internalChannels.Where(a => a.IsAllowed).ToList();
        }

        public string SetChannel(int channelValue)
        {
            var sb = new StringBuilder();
            foreach (var testChannel in _internalChannels)
            {
                // A value matching no channel yields all '0'. With the example above,
                // SetChannelIndex(1) picks 5010 and returns "0010".
                testChannel.State = (testChannel.Value == channelValue ? '1' : '0');
            }
            _internalChannels.ForEach(a => sb.Append(a.State));
            return sb.ToString();
        }

        public string SetChannelIndex(int index)
        {
            return SetChannel(Channels[index].Value);
        }

        internal object SetEnableAll()
        {
            var sb = new StringBuilder();
            _internalChannels.ForEach(a => sb.Append('1'));
            return sb.ToString();
        }
    }

    class TpuTestChannel
    {
        public TpuTestChannel(int channelNumber, bool isAllowed)
        {
            Value = channelNumber;
            IsAllowed = isAllowed;
        }
        public bool IsAllowed { get; private set; }
        public int Value { get; private set; }

        public char State { get; set; }
    }    
}
