/*
 * Defines the columns of a sector monitor file and how each column's value is written for a single
 * device. The constructor builds an ordered list of headers and a table from column key to append
 * action, then calls Init. RebuildStorage merges those headers with the selection stored in the
 * settings. SetSelectedColumns records a new selection and rebuilds the ordered list of actions
 * that fill each line. Columns split into HBS and HSU variants write a value only for the matching
 * kind of device and a placeholder for any other.
 */
using System;
using System.Collections.Extensions;
using System.Linq;
using System.Text;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.Classes.Helpers
{
    internal class SectorMonitorFileHelper : MonitorFileHelperBase
    {
        /// <summary>
        /// Converter for the service category column, created once and reused for every line.
        /// </summary>
        private ServiceCategoryConverter _serviceCategoryConverter;

        public SectorMonitorFileHelper()
        {
            _serviceCategoryConverter = new ServiceCategoryConverter();

            // The order of this list sets the column order in the file, because SetSelectedColumns
            // builds the action list by walking it. DeviceName and IpAddress start selected with
            // IsEnabled false, and RssExtended starts explicitly unselected. ColumnName is also
            // the text used to match grid columns in SetSelectedColumns, so each header needs a
            // distinct name to receive its own selection.
            _headers = new System.Collections.Generic.List<MonitorFileColumn>
            {
                new MonitorFileColumn(GlobalConsts.ColumnNames.DeviceName, "Device Name") { IsSelected = true, IsEnabled = false },
                new MonitorFileColumn(GlobalConsts.ColumnNames.IpAddress, "IP Address") { IsSelected = true, IsEnabled = false },
                new MonitorFileColumn(GlobalConsts.ColumnNames.IPv6Address, "IPv6 Address"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.Location, "Location"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RssHbs, GlobalResource.ctlRadioInterfaceTxt_RssTitle + " (HBS)"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RssHsu, GlobalResource.ctlRadioInterfaceTxt_RssTitle + " (HSU)"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RssExtended, "RSS Extended [dBm]") { IsSelected = false },
                new MonitorFileColumn(GlobalConsts.ColumnNames.TputHbs,        GlobalResource.ctlEthServiceTxt_Title + " (HBS)"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.TputHsu,        GlobalResource.ctlEthServiceTxt_Title + " (HSU)"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.MaxTputHbs,     GlobalResource.PeakTputHeader + " (HBS)"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.MaxTputHsu,     GlobalResource.PeakTputHeader + " (HSU)"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RxTxRates, "RxTx Rates"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RxTxRatesLan1, "Lan1 RxTx Rates "),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RxTxRatesLan2, "Lan2 RxTx Rates"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.Type, "Type"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.Level, "Level"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.Range, "Range [km]"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.TimeSlotsDl, "Resources DL"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.TimeSlotsUl, "Resources UL"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RateHbs, "Rate HBS"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.RateHsu, "Rate HSU"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.GpsStatus, "GPS State"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.GpsData, "GPS Data"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.BsaAzimuth, "Smart Antenna Azimuth [°]"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.SyncePerformanceHbs, "SyncE Performance HBS"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.SyncePerformanceHsu, "SyncE Performance HSU"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.TcPerformanceHsu, "1588TC Performance HSU"),
                new MonitorFileColumn(GlobalConsts.ColumnNames.ServiceCategoryId, "Service Category")
            };

            // Every key in _headers needs an entry here. SetSelectedColumns indexes this
            // dictionary with each selected key and throws KeyNotFoundException for a missing one.
            // The actions not defined in this class come from the base.
            _data = new System.Collections.Generic.Dictionary<GlobalConsts.ColumnNames, System.Action<StringBuilder, IDevice, string>>
            {
                { GlobalConsts.ColumnNames.DeviceName, AddDeviceNameAction },
                { GlobalConsts.ColumnNames.IpAddress, AddIpAction },
                { GlobalConsts.ColumnNames.IPv6Address, AddIpV6Action },
                { GlobalConsts.ColumnNames.Location, AddLocationAction },
                { GlobalConsts.ColumnNames.RssHbs, AddRssHbsAction },
                { GlobalConsts.ColumnNames.RssHsu, AddRssHsuAction },
                { GlobalConsts.ColumnNames.RssExtended, AddExtendedRssAction },
                { GlobalConsts.ColumnNames.TputHbs,    AddTputHbsAction },
                { GlobalConsts.ColumnNames.TputHsu,    AddTputHsuAction },
                { GlobalConsts.ColumnNames.MaxTputHbs, AddPeakTputHbsAction },
                { GlobalConsts.ColumnNames.MaxTputHsu, AddPeakTputHsuAction },
                { GlobalConsts.ColumnNames.RxTxRates, AddRxTxRatesAction },
                { GlobalConsts.ColumnNames.RxTxRatesLan1, AddRxTxRatesActionLan1 },
                { GlobalConsts.ColumnNames.RxTxRatesLan2, AddRxTxRatesActionLan2 },
                { GlobalConsts.ColumnNames.Type, AddTypeAction },
                { GlobalConsts.ColumnNames.Level, AddLevelAction },
                { GlobalConsts.ColumnNames.Range, AddRangeAction },
                { GlobalConsts.ColumnNames.TimeSlotsDl, AddTimeSlotsDlAction },
                { GlobalConsts.ColumnNames.TimeSlotsUl, AddTimeSlotsUlAction },
                { GlobalConsts.ColumnNames.RateHbs, AddRateHbsAction },
                { GlobalConsts.ColumnNames.RateHsu, AddRateHsuAction },
                { GlobalConsts.ColumnNames.GpsStatus, AddGpsStateAction },
                { GlobalConsts.ColumnNames.GpsData, AddGpsDataAction },
                { GlobalConsts.ColumnNames.BsaAzimuth, AddBsaAzimuthAction },
                { GlobalConsts.ColumnNames.SyncePerformanceHbs, AddSyncEPerformanceHbsAction },
                { GlobalConsts.ColumnNames.SyncePerformanceHsu, AddSyncEPerformanceAction },
                { GlobalConsts.ColumnNames.TcPerformanceHsu, AddTcPerformanceAction },
                { GlobalConsts.ColumnNames.ServiceCategoryId, AddServiceCategoryAction }
            };

            // Runs only after both _headers and _data are assigned, so anything Init does with
            // them sees the full set.
            Init();
        }

        /// <summary>
        /// Two passes. The first adds to the settings any header they lack, and the second copies
        /// every stored IsSelected back onto the matching header.
        /// </summary>
        protected override void RebuildStorage()
        {
            try
            {
                _headers.ForEach((header) =>
                {
                    if (!_settings.SectorMonitorHeaders.ContainsKey(header.Key))
                    {
                        // A new settings entry copies only Key, ColumnName and IsSelected from the
                        // default. IsEnabled is not carried over.
                        _settings.SectorMonitorHeaders.Add(header.Key, new MonitorFileColumn(header.Key, header.ColumnName) { IsSelected = header.IsSelected });
                    }
                });

                // Stored choices override the defaults. A stored key with no matching header makes
                // First throw, which ends this loop and is caught below, so the settings entries
                // after it leave their headers at the defaults.
                _settings.SectorMonitorHeaders.ForEach((header) =>
                {
                    _headers.First((a) => a.Key == header.Key).IsSelected = header.Value.IsSelected;
                });
            }
            catch (System.Exception ex)
            {
                // The error is logged and not rethrown, so the caller continues with whatever the
                // passes completed.
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Headers are matched to grid columns by ColumnName, not by Key, and to settings entries
        /// by Key. Every header must have both a grid column and a settings entry, or First throws;
        /// nothing in this method catches that.
        /// </summary>
        protected override void SetSelectedColumns(System.Collections.Generic.IEnumerable<IGridColumn> selectedColumns)
        {
            _headers.ForEach((header) =>
            {
                header.IsSelected = selectedColumns.First((a) => a.ColumnName.Equals(header.ColumnName)).IsSelected;
                _settings.SectorMonitorHeaders.First((a) => a.Key == header.Key).Value.IsSelected = header.IsSelected;
            });
            // Rebuilt from empty, so deselected columns drop out and the order follows _headers,
            // not selectedColumns. For example, if only Device Name, IP Address and Location are
            // selected, the list holds AddDeviceNameAction, AddIpAction and AddLocationAction in
            // that order.
            _currentData.Clear();
            _headers.Where((header) => header.IsSelected).ForEach((header) => _currentData.Add(_data[header.Key]));
        }

        /// <summary>
        /// Both rate columns read the same ITxRxRateExtendedMp object of the device: HBS uses
        /// RateIndex, CurrentCbwInd and IsSgi, and HSU uses the Cpe-suffixed fields. A value is
        /// written only for an ICpe whose rate has that type; any other device gets one
        /// placeholder.
        /// </summary>
        private void AddRateHbsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe && device.TxRxRate is ITxRxRateExtendedMp)
            {
                var rateExtended = (ITxRxRateExtendedMp)device.TxRxRate;
                var value = _mscIndexConverter.Convert(new object[]
                    { rateExtended.RateIndex, rateExtended.CurrentCbwInd, rateExtended.IsSgi }, null, null, null).ToString();
                monitorLine.Append(delimeter).Append(value);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 1);
            }
        }

        /// <summary>
        /// HSU counterpart of AddRateHbsAction, with the same type checks and the same one-slot
        /// placeholder.
        /// </summary>
        private void AddRateHsuAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe && device.TxRxRate is ITxRxRateExtendedMp)
            {
                var rateExtended = (ITxRxRateExtendedMp)device.TxRxRate;
                var value = _mscIndexConverter.Convert(new object[]
                    { rateExtended.RateIndexCpe, rateExtended.CurrentCbwIndCpe, rateExtended.IsSgiCpe }, null, null, null).ToString();
                monitorLine.Append(delimeter).Append(value);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 1);
            }
        }

        /// <summary>
        /// Filled only for IBts devices, whose Ethernet is cast to IEthernetBts. Any other device
        /// gets one placeholder.
        /// </summary>
        private void AddSyncEPerformanceHbsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is IBts)
            {
                var status = _syncServiceConverter.Convert(((IEthernetBts)device.Ethernet).SyncEPerformance, null, "synce perf state", null).ToString();
                monitorLine.Append(delimeter).Append(status);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 1);
            }
        }

        /// <summary>
        /// The HSU SyncE column takes only ICpeRemote devices, reading SyncEPerformance through the
        /// IEthernetCpe cast.
        /// </summary>
        private void AddSyncEPerformanceAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeRemote)
            {
                var status = _syncServiceConverter.Convert(((IEthernetCpe)device.Ethernet).SyncEPerformance, null, "synce perf state", null).ToString();
                monitorLine.Append(delimeter).Append(status);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 1);
            }
        }

        /// <summary>
        /// The 1588TC column exists only on the HSU side, so only ICpeRemote devices write a value
        /// and everything else gets a placeholder.
        /// </summary>
        private void AddTcPerformanceAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeRemote)
            {
                var status = _syncServiceConverter.Convert(((IEthernetCpe)device.Ethernet).TcPerformance, null, "tc perf state", null).ToString();
                monitorLine.Append(delimeter).Append(status);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 1);
            }
        }

        private void AddServiceCategoryAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpeRemote)
            {
                // Fetches the sector's BTS through Caliburn.Micro's IoC container on every call,
                // so each remote CPE line does its own lookup.
                IBtsSector sector = IoC.Get<IDataAccess>().Sector.Bts;
                // The converter receives the category id and that BTS as one array, with "name" as
                // the parameter, and its result is written as a single field.
                var status = _serviceCategoryConverter.Convert(new object[] { ((ICpeRemote)device).ServiceCategoryId, sector }, null, "name", null).ToString();
                monitorLine.Append(delimeter).Append(status);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 1);
            }
        }
    }
}
