/*
 * Adapts a channel bandwidth list and a selected bandwidth value for a device that supports
 * dynamic channel bandwidth; values[1] is the device. With the "list" parameter, entries with
 * CbwIndex 3 to 5 are folded into one synthetic "Auto(...)" item whose value is 20. With "value",
 * any selection of 20 or more is shown as 20, so it matches that Auto item. Other devices,
 * parameters or cases pass values[0] through unchanged. ConvertBack writes only the selected value
 * back.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Data;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces;

namespace BraveRo.Converters
{
    public class CbwListConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            // While either binding is still unresolved, the target is left untouched.
            if (values[0] == null || values[1] == null)
            {
                return Binding.DoNothing;
            }

            var device = values[1];
            if (parameter != null && parameter.Equals("list"))
            {
                var channelBandwidthes = values[0] as IList<IChannelBandwith>;

                if (device is ICpe && channelBandwidthes != null && IsDynamicCBWSupported(device as ICpe))
                {
                    // Folding happens only if some entry has index 4 or 5. The loop then removes
                    // indexes 3, 4 and 5 from the list and collects their labels.
                    if (channelBandwidthes.Any(cbw => cbw.CbwIndex > 3 && cbw.CbwIndex < 6))
                    {
                        IList<IChannelBandwith> newList = new List<IChannelBandwith>();
                        var autoCbws = new StringBuilder();
                        autoCbws.Append("(");
                        // Index 3 is appended without a slash and the others with a leading slash.
                        // Indexes 3, 4 and 5 labelled A, B and C therefore give "Auto(A/B/C)",
                        // which is added after the kept entries. If index 3 is absent, the text
                        // inside the parentheses starts with a slash.
                        channelBandwidthes.ForEach(cbw =>
                            {
                                if(cbw.CbwIndex < 3 || cbw.CbwIndex > 5)
                                {
                                    newList.Add(cbw);
                                }
                                else
                                {
                                    if(cbw.CbwIndex == 3)
                                    {
                                        autoCbws.Append(cbw.CbwDisplayValue);
                                    }
                                    else
                                    {
                                        autoCbws.Append("/" + cbw.CbwDisplayValue);
                                    }
                                }
                            });
                        autoCbws.Append(")"); 
                        newList.Add(new CbwDisplayItem
                        {
                            CbwValue = 20,
                            CbwDisplayValue = "Auto" + autoCbws,
                        });
                        return newList;
                    }
                }

            }
            else if (parameter != null && parameter.Equals("value"))
            {
                // In "value" mode values[0] must be an int, or the cast throws.
                var value = (int) values[0];
                if (device is ICpe && value >= 20 && IsDynamicCBWSupported(device as ICpe))
                {
                    return 20;
                }
            }
            return values[0];
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            if(parameter != null && parameter.Equals("value"))
            {
                // Only the first source, the selected value, is updated. The device binding gets
                // DoNothing, and a null value also leaves its source alone.
                return new object[]
                {
                    value ?? Binding.DoNothing,
                    Binding.DoNothing
                };
            }
            return null;
        }

        /// <summary>
        /// The deciding flag depends on the device. Devices whose Support reports
        /// CBw7and14Supported use DynamicCBWSupported. Otherwise, BSA-capable devices count only
        /// when their operation mode is DynamicCbw, and the rest fall back to DynamicCBWSupported.
        /// The casts to ISupportCpe throw if Support is not that type.
        /// </summary>
        private bool IsDynamicCBWSupported(ICpe device)
        {
            if (device.Support.CBw7and14Supported)
            {
                return ((ISupportCpe)device.Support).DynamicCBWSupported;
            }
            if (device.Support.BsaModeSupported)
            {
                return device.GlobalData.BsaOperationMode == BsaOperationModes.DynamicCbw;
            }
            return ((ISupportCpe)device.Support).DynamicCBWSupported;
        }
    }

    /// <summary>
    /// Minimal bandwidth entry used for the synthetic Auto item. Only CbwValue and CbwDisplayValue
    /// are set, Clone throws, and the other members keep their defaults.
    /// </summary>
    class CbwDisplayItem: Model, IChannelBandwith
    {
        public IChannelBandwith Clone()
        {
            throw new NotImplementedException();
        }

        public int CbwValue { get; set; }
        public string CbwDisplayValue { get; set; }
        public GlobalConsts.eCBWACSStates CbwState { get; private set; }
        public IList<IChannel> ChannelsList { get; set; }
        public int CbwIndex { get; private set; }
        public EConflictStates ConflictState { get; private set; }
    }
}
