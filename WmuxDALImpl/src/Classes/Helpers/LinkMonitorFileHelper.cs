/*
 * Describes the columns of a per-link monitor export and writes their text: a header title set per
 * column and, for each device row, the values produced by the action mapped to that column. The
 * constructor builds the column list and the key-to-action map. RebuildStorage and
 * SetSelectedColumns keep the column selection in step with the persisted LinkMonitorHeaders
 * settings. SetSelectedColumns also rebuilds _currentData, the ordered list of actions for the
 * selected columns. Most columns come in pairs that write the remote value under the (HBS) title
 * and the local value under the (HSU) title, and the three rate columns each expand into eight
 * fields.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.Classes.Helpers
{
    #region Network Monitor file columns
    /// <summary>
    /// Link-level variant of MonitorFileHelperBase. The shared fields (_headers, _data,
    /// _currentData, _settings) are inherited, and this class overrides the members whose device
    /// values come in remote/local pairs.
    /// </summary>
    internal class LinkMonitorFileHelper : MonitorFileHelperBase
    {
        /// <summary>
        /// Builds twenty columns, six of them selected by default: device name, IP, both RSS
        /// columns and both throughput columns. It then maps every column key to the action that
        /// writes its values, and Init runs last so both collections are already filled when it is
        /// called.
        /// </summary>
        public LinkMonitorFileHelper()
        {
            // The order of this list sets the order of the actions in _currentData, because
            // SetSelectedColumns walks it in sequence.
            _headers = new List<MonitorFileColumn>
            {
                new MonitorFileColumn(GlobalConsts.ColumnNames.DEVICE_NAME, "Device Name") { IsSelected = true },
                new MonitorFileColumn(GlobalConsts.ColumnNames.IP, "IP Address") { IsSelected = true },
                new MonitorFileColumn(GlobalConsts.ColumnNames.IPV6, "IPv6 Address"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.LOCATION, "Location"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RSS_HBS , string.Concat(GlobalResource.ctlRadioInterfaceTxt_RssTitle," (HBS)")) { IsSelected = true },
                new MonitorFileColumn(GlobalConsts.ColumnNames.RSS_HSU , string.Concat(GlobalResource.ctlRadioInterfaceTxt_RssTitle," (HSU)")) { IsSelected = true },
                new MonitorFileColumn(GlobalConsts.ColumnNames.RSS_EXTENDED, "RSS Extended [dBm]"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.TPUT_HBS, string.Concat(GlobalResource.ctlEthServiceTxt_Title," (HBS)")) { IsSelected = true },
                new MonitorFileColumn(GlobalConsts.ColumnNames.TPUT_HSU, string.Concat(GlobalResource.ctlEthServiceTxt_Title," (HSU)")) { IsSelected = true },
                new MonitorFileColumn(GlobalConsts.ColumnNames.PEAK_TPUT_HBS , string.Concat(GlobalResource.PeakTputHeader," (HBS)")),
                new MonitorFileColumn(GlobalConsts.ColumnNames.PEAK_TPUT_HSU , string.Concat(GlobalResource.PeakTputHeader," (HSU)")),
                new MonitorFileColumn(GlobalConsts.ColumnNames.TX_RX_RATES, "RxTx Rates"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.LAN1_TX_RX_RATES, "Lan1 RxTx Rates "),
                new MonitorFileColumn(GlobalConsts.ColumnNames.LAN2_TX_RX_RATES, "Lan2 RxTx Rates"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RATE_HBS, "Rate HBS"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RATE_HSU, "Rate HSU"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.GPS_STATE, "GPS State"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.GPS_DATA, "GPS Data"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.SYNCE_PERFORMANCE, "SyncE Performance"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.TC_PERFORMANCE, "1588TC Performance")
            };

            // Every selected key must have an entry here, because SetSelectedColumns looks actions
            // up with the indexer, which throws KeyNotFoundException for a missing key.
            _data = new Dictionary<GlobalConsts.ColumnNames, Action<StringBuilder, IDevice, string>>()
            {
                {GlobalConsts.ColumnNames.DEVICE_NAME, AddDeviceNameAction},
                {GlobalConsts.ColumnNames.IP, AddIpAction},
                {GlobalConsts.ColumnNames.IPV6, AddIpV6Action},
                {GlobalConsts.ColumnNames.LOCATION, AddLocationAction},
                {GlobalConsts.ColumnNames.RSS_HBS, AddRssHbsAction},
                {GlobalConsts.ColumnNames.RSS_HSU, AddRssHsuAction},
                {GlobalConsts.ColumnNames.RSS_EXTENDED, AddExtendedRssAction},
                {GlobalConsts.ColumnNames.TPUT_HBS, AddTputHbsAction},
                {GlobalConsts.ColumnNames.TPUT_HSU, AddTputHsuAction},
                {GlobalConsts.ColumnNames.PEAK_TPUT_HBS, AddPeakTputHbsAction},
                {GlobalConsts.ColumnNames.PEAK_TPUT_HSU, AddPeakTputHsuAction},
                {GlobalConsts.ColumnNames.TX_RX_RATES, AddRxTxRatesAction},
                {GlobalConsts.ColumnNames.LAN1_TX_RX_RATES, AddRxTxRatesActionLan1},
                {GlobalConsts.ColumnNames.LAN2_TX_RX_RATES, AddRxTxRatesActionLan2},
                {GlobalConsts.ColumnNames.RATE_HBS, AddRateHbsAction},
                {GlobalConsts.ColumnNames.RATE_HSU, AddRateHsuAction},
                {GlobalConsts.ColumnNames.GPS_STATE, AddGpsStateAction},
                {GlobalConsts.ColumnNames.GPS_DATA, AddGpsDataAction},
                {GlobalConsts.ColumnNames.SYNCE_PERFORMANCE,AddSyncEPerformanceAction },
                {GlobalConsts.ColumnNames.TC_PERFORMANCE,AddTcPerformanceAction },
            };
            Init();
        }

        #region private methods

        /// <summary>
        /// Reconciles the stored selection with the current column set in two passes. First, any
        /// column missing from _settings.LinkMonitorHeaders is added with its default IsSelected.
        /// Then every stored entry's IsSelected is copied back onto the matching header.
        /// </summary>
        protected override void RebuildStorage()
        {
            try
            {
                _headers.ForEach(header =>
                {
                    // Only missing keys are added, so a selection that is already stored is never
                    // overwritten by the defaults.
                    if (!_settings.LinkMonitorHeaders.ContainsKey(header.Key))
                        _settings.LinkMonitorHeaders.Add(header.Key, new MonitorFileColumn(header.Key, header.ColumnName) { IsSelected = header.IsSelected });
                });
                // First throws InvalidOperationException if the settings hold a key that is not in
                // _headers. The catch below logs it, and headers handled before that entry keep
                // the stored value.
                _settings.LinkMonitorHeaders.ForEach(header => _headers.First(a => a.Key == header.Key).IsSelected = header.Value.IsSelected);
            }
            catch (Exception ex)
            {
                // Failures are logged and swallowed, so the helper keeps whatever selection state
                // it had reached.
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Copies the selection from the grid columns onto _headers and into the persisted
        /// settings, then rebuilds _currentData from scratch.
        /// </summary>
        protected override void SetSelectedColumns(IEnumerable<IGridColumn> selectedColumns)
        {
            _headers.ForEach(header =>
            {
                // Grid columns are matched by display ColumnName, not by Key. First throws if no
                // grid column carries a header's name, and nothing in this method catches that.
                header.IsSelected = selectedColumns.First(a => a.ColumnName.Equals(header.ColumnName)).IsSelected;
                // Settings are matched by Key, which relies on RebuildStorage having added an
                // entry for every header.
                _settings.LinkMonitorHeaders.First(a => a.Key == header.Key).Value.IsSelected = header.IsSelected;
            });
            // Clearing first keeps repeated calls from piling up duplicate actions.
            _currentData.Clear();
            // Actions follow _headers order whatever order the grid uses. For example, selecting
            // only HSU throughput and device name gives [AddDeviceNameAction, AddTputHsuAction].
            _headers.Where(header => header.IsSelected).ForEach(header => _currentData.Add(_data[header.Key]));
        }

        /// <summary>
        /// Writes the header titles for one column, each followed by the delimiter. The titles must
        /// match, in count and order, the values that the matching action writes, and any key not
        /// listed here falls through to the base class.
        /// </summary>
        protected override void AppendColumns(MonitorFileColumn header, StringBuilder line, string delimiter)
        {
            switch (header.Key)
            {
                // Paired columns get two titles with HBS first, matching the remote-then-local
                // order of the data actions.
                case GlobalConsts.ColumnNames.DEVICE_NAME:
                    line.Append("Device Name (HBS)").Append(delimiter);
                    line.Append("Device Name (HSU)").Append(delimiter);
                    break;

                case GlobalConsts.ColumnNames.IP:
                    line.Append("IP Address (HBS)").Append(delimiter);
                    line.Append("IP Address (HSU)").Append(delimiter);
                    break;

                case GlobalConsts.ColumnNames.IPV6:
                    line.Append("IPv6 Address (HBS)").Append(delimiter);
                    line.Append("IPv6 Address (HSU)").Append(delimiter);
                    break;

                case GlobalConsts.ColumnNames.LOCATION:
                    line.Append("Location (HBS)").Append(delimiter);
                    line.Append("Location (HSU)").Append(delimiter);
                    break;

                // One rate column becomes eight titles: Rx then Tx in frames, then Rx then Tx in
                // Mbps, each as an HBS/HSU pair.
                case GlobalConsts.ColumnNames.TX_RX_RATES:
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewRx, "[Fps] (HBS)")).Append(delimiter);
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewRx, "[Fps] (HSU)")).Append(delimiter);
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewTx, "[Fps] (HBS)")).Append(delimiter);
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewTx, "[Fps] (HSU)")).Append(delimiter);
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewRx, "[Mbps] (HBS)")).Append(delimiter);
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewRx, "[Mbps] (HSU)")).Append(delimiter);
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewTx, "[Mbps] (HBS)")).Append(delimiter);
                    line.Append(string.Concat(GlobalResource.ctlEthServiceTxt_EthViewTx, "[Mbps] (HSU)")).Append(delimiter);
                    break;

                case GlobalConsts.ColumnNames.LAN1_TX_RX_RATES:
                    line.Append("Lan1 Rx Rate [Fps] (HBS)").Append(delimiter);
                    line.Append("Lan1 Rx Rate [Fps] (HSU)").Append(delimiter);
                    line.Append("Lan1 Tx Rate [Fps] (HBS)").Append(delimiter);
                    line.Append("Lan1 Tx Rate [Fps] (HSU)").Append(delimiter);
                    line.Append("Lan1 Rx Rate [Mbps] (HBS)").Append(delimiter);
                    line.Append("Lan1 Rx Rate [Mbps] (HSU)").Append(delimiter);
                    line.Append("Lan1 Tx Rate [Mbps] (HBS)").Append(delimiter);
                    line.Append("Lan1 Tx Rate [Mbps] (HSU)").Append(delimiter);
                    break;

                case GlobalConsts.ColumnNames.LAN2_TX_RX_RATES:
                    line.Append("Lan2 Rx Rate [Fps] (HBS)").Append(delimiter);
                    line.Append("Lan2 Rx Rate [Fps] (HSU)").Append(delimiter);
                    line.Append("Lan2 Tx Rate [Fps] (HBS)").Append(delimiter);
                    line.Append("Lan2 Tx Rate [Fps] (HSU)").Append(delimiter);
                    line.Append("Lan2 Rx Rate [Mbps] (HBS)").Append(delimiter);
                    line.Append("Lan2 Rx Rate [Mbps] (HSU)").Append(delimiter);
                    line.Append("Lan2 Tx Rate [Mbps] (HBS)").Append(delimiter);
                    line.Append("Lan2 Tx Rate [Mbps] (HSU)").Append(delimiter);
                    break;

                default:
                    base.AppendColumns(header, line, delimiter);
                    break;
            }
        }

        /// <summary>
        /// Writes the remote name and then the local name, each preceded by the delimiter, whereas
        /// header titles are followed by one. A device that is not an ICpeDirectSector adds nothing
        /// to the line and only logs an error, and the paired actions below have the same shape.
        /// </summary>
        protected override void AddDeviceNameAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                monitorLine.Append(delimeter).Append(cpeSec.NameRemote);
                monitorLine.Append(delimeter).Append(cpeSec.Name);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddDeviceNameAction()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// Same remote-then-local pairing, using IPAddress from IpParamsRemote and then from
        /// IpParams.
        /// </summary>
        protected override void AddIpAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                monitorLine.Append(delimeter).Append(cpeSec.IpParamsRemote.IPAddress);
                monitorLine.Append(delimeter).Append(cpeSec.IpParams.IPAddress);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddIpAction()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// IPv6 counterpart of AddIpAction, reading IPv6Address from the same two parameter sets.
        /// </summary>
        protected override void AddIpV6Action(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                monitorLine.Append(delimeter).Append(cpeSec.IpParamsRemote.IPv6Address);
                monitorLine.Append(delimeter).Append(cpeSec.IpParams.IPv6Address);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddIpV6Action()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// Writes LocationRemote under the HBS title and Location under the HSU title.
        /// </summary>
        protected override void AddLocationAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                monitorLine.Append(delimeter).Append(cpeSec.LocationRemote);
                monitorLine.Append(delimeter).Append(cpeSec.Location);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddLocationAction()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// Writes eight values in the exact order of the TX_RX_RATES titles: RxRateFrames,
        /// TxRateFrames, RxRateBytes, TxRateBytes, each as a remote-then-local pair.
        /// </summary>
        protected override void AddRxTxRatesAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.RxRateFrames);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.RxRateFrames);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.TxRateFrames);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.TxRateFrames);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.RxRateBytes);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.RxRateBytes);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.TxRateBytes);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.TxRateBytes);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddRxTxRatesAction()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// Lan1 version of AddRxTxRatesAction, keeping the same eight-field order with the Lan1
        /// counters.
        /// </summary>
        protected override void AddRxTxRatesActionLan1(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.RxRateFramesLan1);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.RxRateFramesLan1);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.TxRateFramesLan1);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.TxRateFramesLan1);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.RxRateBytesLan1);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.RxRateBytesLan1);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.TxRateBytesLan1);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.TxRateBytesLan1);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddRxTxRatesActionLan1()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// Lan2 version of AddRxTxRatesAction, keeping the same eight-field order with the Lan2
        /// counters.
        /// </summary>
        protected override void AddRxTxRatesActionLan2(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.RxRateFramesLan2);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.RxRateFramesLan2);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.TxRateFramesLan2);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.TxRateFramesLan2);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.RxRateBytesLan2);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.RxRateBytesLan2);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRateRemote.TxRateBytesLan2);
                monitorLine.Append(delimeter).Append(cpeSec.TxRxRate.TxRateBytesLan2);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddRxTxRatesActionLan2()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// Writes one field: the remote rate turned into text by _mscIndexConverter from RateIndex,
        /// CurrentCbwInd and IsSgi, passed in that order.
        /// </summary>
        protected virtual void AddRateHbsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeDirectSector)
            {
                var cpeSec = device as ICpeDirectSector;
                // Each cast to ITxRxRateExtended throws InvalidCastException if TxRxRateRemote
                // does not implement that interface, and nothing here catches it. The three
                // trailing nulls fill the converter's remaining parameters.
                string rateStr = _mscIndexConverter.Convert(new object[] { ((ITxRxRateExtended)cpeSec.TxRxRateRemote).RateIndex, ((ITxRxRateExtended)cpeSec.TxRxRateRemote).CurrentCbwInd, ((ITxRxRateExtended)cpeSec.TxRxRateRemote).IsSgi }, null, null, null).ToString();
                monitorLine.Append(delimeter).Append(rateStr);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddRateHbsAction()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// HSU counterpart of AddRateHbsAction, but it only requires ICpe and reads the local
        /// TxRxRate. It is private rather than virtual, so subclasses can replace the HBS version
        /// but not this one.
        /// </summary>
        private void AddRateHsuAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                string rateStr = _mscIndexConverter.Convert(new object[] { ((ITxRxRateExtended)cpe.TxRxRate).RateIndex, ((ITxRxRateExtended)cpe.TxRxRate).CurrentCbwInd, ((ITxRxRateExtended)cpe.TxRxRate).IsSgi }, null, null, null).ToString();
                monitorLine.Append(delimeter).Append(rateStr);
            }
            else
                ErrorLogger.addToLog("wrong device received on AddRateHsuAction()", "class LinkMonitorFileHelper", LogLevel.Error);
        }

        /// <summary>
        /// Reads nothing from the device. It calls AppendCharsWhenNoValue with a count of 1, so the
        /// column still gets one field of the base class's no-value output, and subclasses can
        /// override it to write real values.
        /// </summary>
        protected virtual void AddSyncEPerformanceAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
             AppendCharsWhenNoValue(monitorLine, delimeter, 1);
        }

        /// <summary>
        /// Same one-field placeholder for the 1588 TC column, overridable in the same way.
        /// </summary>
        protected virtual void AddTcPerformanceAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            AppendCharsWhenNoValue(monitorLine, delimeter, 1);
        }

        #endregion
    }
        

    #endregion
}
