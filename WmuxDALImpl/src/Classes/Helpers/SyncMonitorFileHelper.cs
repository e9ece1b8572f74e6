/*
 * Configures the monitor-file columns for sync devices: device name and IP address start selected
 * with IsEnabled false, and the rest start unselected, each key paired with a writer. Selections
 * persist in the SyncMonitorHeaders dictionary of the runtime settings; RebuildStorage seeds and
 * reads it, and SetSelectedColumns updates it. GPS data gains a fifth field, the satellite count,
 * in both header and data rows. Two sync-only columns read HssData from ISyncDevice devices.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WmuxCommonCS;
using WmuxDALCommon.Converters;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.Classes.Helpers
{
    class SyncMonitorFileHelper : MonitorFileHelperBase
    {
        public SyncMonitorFileHelper()
        {

            // Column order here is the output order of both header and data rows.
            _headers = new List<MonitorFileColumn>()
                            {
                                new MonitorFileColumn(GlobalConsts.ColumnNames.DeviceName, "Device Name")
                                    {
                                        IsSelected = true,
                                        IsEnabled = false
                                    },
                                new MonitorFileColumn(GlobalConsts.ColumnNames.IpAddress, "IP Address")
                                    {
                                        IsSelected = true,
                                        IsEnabled = false
                                    },
                                new MonitorFileColumn(GlobalConsts.ColumnNames.IpV6Address, "IPv6 Address"),
                                new MonitorFileColumn(GlobalConsts.ColumnNames.Location, "Location"){},
                                new MonitorFileColumn(GlobalConsts.ColumnNames.RxTxRates, "RxTx Rates"){},
                                new MonitorFileColumn(GlobalConsts.ColumnNames.GpsState, "GPS State"){},
                                new MonitorFileColumn(GlobalConsts.ColumnNames.GpsData, "GPS Data"){},
                                new MonitorFileColumn(GlobalConsts.ColumnNames.ExternalPulses, "External Pulses"),
                                new MonitorFileColumn(GlobalConsts.ColumnNames.NumOfEhscs, "Number of EHSC's")
                            };

            // Every key in _headers has a writer here, which Init and SetSelectedColumns rely on
            // when looking keys up.
            _data = new Dictionary<GlobalConsts.ColumnNames, Action<StringBuilder, IDevice, string>>()
                        {
                            { GlobalConsts.ColumnNames.DeviceName, AddDeviceNameAction },
                            { GlobalConsts.ColumnNames.IpAddress, AddIpAction },
                            { GlobalConsts.ColumnNames.IpV6Address, AddIpV6Action },
                            { GlobalConsts.ColumnNames.Location, AddLocationAction },
                            { GlobalConsts.ColumnNames.RxTxRates, AddRxTxRatesAction },
                            { GlobalConsts.ColumnNames.GpsState, AddGpsStateAction },
                            { GlobalConsts.ColumnNames.GpsData, AddGpsDataAction },
                            {GlobalConsts.ColumnNames.ExternalPulses,AddSyncExternalPulsesAction},
                            {GlobalConsts.ColumnNames.NumOfEhscs,AddSyncNumOfEhscsAction},
                        };
            // Called last because Init reads both _headers and _data, and the RebuildStorage it
            // runs needs _settings from the base constructor.
            Init();
            
        }

       protected override void RebuildStorage()
       {
            try
            {
                _headers.ForEach(
                header =>
                {
                
                    // Missing keys are stored as new column objects carrying the current default
                    // selection, so the settings do not share objects with _headers.
                    if (!_settings.SyncMonitorHeaders.ContainsKey(header.Key))
                    {
                        _settings.SyncMonitorHeaders.Add(header.Key, new MonitorFileColumn(header.Key,header.ColumnName){ IsSelected = header.IsSelected});
                    }
                });

                // Stored selections then override the defaults. A stored key with no matching
                // header makes First throw, and the catch below logs it, leaving later entries
                // unapplied.
                _settings.SyncMonitorHeaders.ForEach(header=>
                                                         {
                                                             _headers.First(a => a.Key == header.Key).IsSelected =
                                                                 header.Value.IsSelected;
                                                         });

            }catch (Exception ex)
            {
                // Errors are logged and swallowed, so construction continues and Init still builds
                // _currentData from whatever flags were set.
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
           
        }

        protected override void SetSelectedColumns(IEnumerable<IGridColumn> selectedColumns)
        {
            _headers.ForEach(header =>
                                 {
                                     // Headers are matched to incoming columns by ColumnName, not
                                     // by key. A header with no matching name makes First throw
                                     // InvalidOperationException.
                                     header.IsSelected = selectedColumns.First(a=>a.ColumnName.Equals(header.ColumnName)).IsSelected;
                                      // Writing the flag back to settings means the next
                                      // RebuildStorage reading these settings restores this
                                      // choice.
                                      _settings.SyncMonitorHeaders.First(a => a.Key == header.Key).Value.IsSelected =
                                            header.IsSelected;
                                 });
            // Writers are rebuilt from scratch in header order so data rows match the new header
            // row.
            _currentData.Clear();
             _headers.Where(header => header.IsSelected).ForEach(header => _currentData.Add(_data[header.Key]));
             
        }

        protected override void AppendColumns(MonitorFileColumn header, StringBuilder line, string delimiter)
        {
            // The base writes the four GPS header fields first, and the satellite header is then
            // added as a fifth.
            base.AppendColumns(header, line, delimiter);
            switch (header.Key)
            {
                case GlobalConsts.ColumnNames.GpsData:
                    line.Append("Number of Satellites").Append(delimiter);
                    break;
            }
           
        }

        /// <summary>
        /// Unlike the base writer, this writes all five fields whatever the GPS state, matching the
        /// five GPS headers.
        /// </summary>
        protected override void AddGpsDataAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
                monitorLine.Append(delimeter)
                .Append(device.GeoInformation.GpsTime);
                monitorLine.Append(delimeter)
                       .Append(device.GeoInformation.DeviceLatitude);
                monitorLine.Append(delimeter)
                       .Append(device.GeoInformation.DeviceLongitude);
                monitorLine.Append(delimeter)
                       .Append(device.GeoInformation.DeviceAltitude);
                monitorLine.Append(delimeter)
                        .Append(device.GeoInformation.NumOfSatellites);
        }

        /// <summary>
        /// Writes the count of EthernetHSCes for ISyncDevice devices, or one empty field otherwise.
        /// </summary>
        protected void AddSyncNumOfEhscsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
           
            if (device is ISyncDevice)
            {
                var hbs = device as ISyncDevice;
                monitorLine.Append(delimeter)
                       .Append(hbs.HssData.EthernetHSCes.Count.ToString());
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddSyncExternalPulsesAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            // A new converter is created on each call to map the detection status to text with the
            // "pulseStatus" parameter, and the result is cast to string.
            var converter = new HssEnumsConverter();
             if (device is ISyncDevice)
            {
                var hbs = device as ISyncDevice;
                var convert = (string)converter.Convert(hbs.HssData.HssMonitorData.ExternalPulsesDetectionStatus, null, "pulseStatus", null);
                monitorLine.Append(delimeter)
                       .Append(convert);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }
  }
}
