/*
 * Turns a band label plus a band or local device into text showing the occupied frequency range,
 * for WPF multi-binding. Convert takes the device's channel manager and hands it to one of two
 * range builders chosen by the manager's interface. It then appends the unit found in the label.
 * When no range can be built, the label is returned unchanged.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public class BandDescriptionConverter : IMultiValueConverter
    {
        public object Convert(object[] value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            // Expects value[0] to be the band label and value[1] the device; when the label is not
            // a string or either value is null, value[0] is returned as it came.
            if (value[0] != null && value[0] is string && value[1] != null)
            {
                IChannelManager channelManager = null;

                if (value[1] is IBand)
                {
                    channelManager = ((IBand)value[1]).ChannelManager;
                }
                else if (value[1] is ILocalDevice)
                {
                    channelManager = ((ILocalDevice)value[1]).ChannelManager;
                }
                else
                {
                    // An unrecognised device type is logged and yields an empty label rather than
                    // the raw band.
                    ErrorLogger.addToLog(string.Format("Unexpected device type was received ({0})", value[1].GetType()), "ERROR - Attempt to cast to invalid type detected");
                    return string.Empty;
                }

                string band = value[0].ToString();

                // Without a channel manager or a label there is nothing to compute, so the label
                // is shown unchanged.
                if (channelManager == null || string.IsNullOrEmpty(band))
                    return band;

                var occupiedBwRange = string.Empty;
                // A manager implementing neither interface leaves the range empty, which also
                // returns the label unchanged.
                if (channelManager is IChannelManagerCommon)
                    occupiedBwRange = BuildOccupiedBwRangeCommon((IChannelManagerCommon)channelManager);
                else if (channelManager is IChannelManagerHR)
                    occupiedBwRange = BuildOccupiedBwRangeHR((IChannelManagerHR)channelManager);
                if (string.IsNullOrEmpty(occupiedBwRange))
                    return band;

                // GHz is looked up before MHz, and the unit is everything from that token to the
                // end, so "5.8 GHz" gives "GHz". If neither token is found, or the token starts
                // the label, units is empty and the result ends in a space.
                int indx = band.IndexOf("GHz");
                if (indx < 0)
                    indx = band.IndexOf("MHz");

                string units = indx > 0 ? band.Substring(indx) : string.Empty;
                return string.Format("{0} {1}", occupiedBwRange, units);
            }

            return value[0];
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Reads the admin-state bitmask for the current bandwidth, where each character is one
        /// channel step of Resolution. It counts up from MinFrequency to the first '1' and down
        /// from MaxFrequency to the last '1'.
        /// </summary>
        private string BuildOccupiedBwRangeCommon(IChannelManagerCommon channelManager)
        {
            if (channelManager.ChannelBW <= 0)
                return string.Empty;

            // First throws if no mapping entry has this bandwidth.
            int cbwIndx = GlobalConsts.CbwIndexMapping.First(cbw => cbw.Value == channelManager.ChannelBW).Key;

            if (!channelManager.CbwAdminStates.ContainsKey(cbwIndx))
                return string.Empty;

            var bitMask = string.Empty;
            channelManager.CbwAdminStates.TryGetValue(cbwIndx, out bitMask);

            var freq = channelManager.MinFrequency;
            var minFreq = 0d;
            var maxFreq = 0d;

            IEnumerator<char> enumerator = bitMask.GetEnumerator();

            while (enumerator.MoveNext())
            {
                if (enumerator.Current.ToString().Equals("1"))
                {
                    minFreq = freq;
                    break;
                }
                freq += channelManager.Resolution;
            }

            enumerator = bitMask.Reverse().GetEnumerator();
            freq = channelManager.MaxFrequency;
            while (enumerator.MoveNext())
            {
                if (enumerator.Current.ToString().Equals("1"))
                {
                    maxFreq = freq;
                    break;
                }
                freq -= channelManager.Resolution;
            }

            var format = "{0:0.000}";
            // A 5 MHz bandwidth gets four decimals so that its half-width of 0.0025 after dividing
            // by 1000 is not rounded away.
            if (channelManager.ChannelBW == 5)
                format = "{0:0.0000}";
            
            
            // A zero edge means no '1' was found in that direction, so no range is shown. Example:
            // MinFrequency 5000, Resolution 5, bitmask "0011100", MaxFrequency 5030 and ChannelBW
            // 10 give centres 5010 and 5020. Each is widened by 5 and divided by 1000, giving
            // "5.005-5.025".
            if (!minFreq.Equals(0) && !maxFreq.Equals(0))
            {
                var formatedMinFreq = String.Format(format, ((minFreq - (channelManager.ChannelBW / 2d)) / 1000));
                var formatedMaxFreq = String.Format(format, ((maxFreq + (channelManager.ChannelBW / 2d)) / 1000));
                var frqRange        = string.Format("{0}-{1}", formatedMinFreq, formatedMaxFreq);

                return frqRange;
            }


            return string.Empty;
        }

        /// <summary>
        /// Uses the same edge widening and formatting as the common builder, but takes the edges
        /// directly from MinFrequency and MaxFrequency with no bitmask.
        /// </summary>
        private string BuildOccupiedBwRangeHR(IChannelManagerHR channelManager)
        {
            if (channelManager.ChannelBW <= 0)
                return string.Empty;

            var format = "{0:0.000}";
            if (channelManager.ChannelBW == 5)
                format = "{0:0.0000}";

            if (!channelManager.MinFrequency.Equals(0) && !channelManager.MaxFrequency.Equals(0))
            {
                var formatedMinFreq = String.Format(format, ((channelManager.MinFrequency - (channelManager.ChannelBW / 2d)) / 1000));
                var formatedMaxFreq = String.Format(format, ((channelManager.MaxFrequency + (channelManager.ChannelBW / 2d)) / 1000));
                return formatedMinFreq + "-" + formatedMaxFreq;
            }

            return string.Empty;
        }
    }
}
