/*
 * Builds the lines of a delimited monitor file for devices: a header row naming the selected
 * columns and, for each device, a data row of their values. A subclass fills _headers with the
 * column list and _data with a writer per column key, then calls Init. Init lets the subclass sync
 * selections with stored settings and gathers the writers of selected columns, in header order,
 * into _currentData. GetDataRow runs those writers after a timestamp, and UpdateSelectedHeaders
 * lets the subclass change the selection and rebuild that list. A column's header text must span
 * as many fields as its writer emits.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon.Converters;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;


namespace WmuxDALImpl.Classes.Helpers
{
    public abstract class MonitorFileHelperBase : IDisposable, IMonitorFileHelper
    {
        /// <summary>
        /// Every column the file can show, in output order. The subclass sets it before Init, and
        /// its IsSelected flags decide which columns appear.
        /// </summary>
        protected List<MonitorFileColumn> _headers;

        /// <summary>
        /// Maps each column key to the writer that emits its value fields. Every selected header
        /// key needs an entry here, or building _currentData throws KeyNotFoundException.
        /// </summary>
        protected Dictionary<GlobalConsts.ColumnNames, Action<StringBuilder, IDevice, string>> _data;
        /// <summary>
        /// Writers of the selected columns in _headers order; this is the list GetDataRow runs. It
        /// is rebuilt when the selection changes so it stays in step with the header row.
        /// </summary>
        protected List<Action<StringBuilder, IDevice, string>> _currentData;
        /// <summary>
        /// Converters are created once in the constructor and shared by every row the value writers
        /// produce.
        /// </summary>
        protected MscIndexConverter _mscIndexConverter;
        protected RangeConverter _rangeConverter;
        protected BsaAzimuthConverter _bsaAzimuthConverter;
        protected SyncServicePerformanceConverter _syncServiceConverter;

        protected IRuntimeSettings _settings;



        /// <summary>
        /// Resolves the runtime settings from the Caliburn.Micro IoC container, so IRuntimeSettings
        /// must already be registered when a helper is constructed.
        /// </summary>
        protected MonitorFileHelperBase()
        {
            _settings = IoC.Get<IRuntimeSettings>();
            _mscIndexConverter = new MscIndexConverter();
            _rangeConverter = new RangeConverter();
            _bsaAzimuthConverter = new BsaAzimuthConverter();
            _syncServiceConverter = new SyncServicePerformanceConverter();
        }

        public string GetHeaderRow(string delimiter)
        {
            StringBuilder line = new StringBuilder();
            // The first field names the timestamp column that GetDataRow writes first. Example
            // with DeviceName and GpsData selected and ";" as delimiter: label;Device Name;GPS
            // Time;Latitude;Longitude;Altitude [m]; where each header field carries a trailing
            // delimiter.
            line.Append(GlobalResource.genDateTime).Append(delimiter);

            // Unselected headers are skipped, and one header may add several fields through
            // AppendColumns.
            _headers.ForEach(header =>
                                 { 
                                    if(header.IsSelected)
                                 AppendColumns(header, line, delimiter);
                                 });
            return line.ToString();
        }


        /// <summary>
        /// Appends to the caller's builder without clearing it, so the caller is responsible for
        /// starting each line.
        /// </summary>
        public void GetDataRow(IDevice device, StringBuilder monitorLine, string delimiter)
        {
            // Local time, formatted with the monitor format resource, is the row's first field and
            // has no delimiter before it.
            string currentTime = System.DateTime.Now.ToString(GlobalResource.DateAndTimeMonitorFormat);
            monitorLine.Append(currentTime);

            // Each writer starts with the delimiter, so fields follow the timestamp as ts;v1;v2
            // with nothing after the last value.
            _currentData.ForEach(data => data(monitorLine, device, delimiter));
        }

        public void UpdateSelectedHeaders(List<IGridColumn> gridColumns)
        {
            // Delegates to the subclass, which updates the flags and rebuilds _currentData.
            SetSelectedColumns(gridColumns);
        }

        public void SelectedHeadersRequest(Action<List<IGridColumn>> action)
        {
            // The list is new but holds the same column objects, so flag changes made through it
            // reach _headers directly. _currentData only follows after UpdateSelectedHeaders.
            action(_headers.OfType<IGridColumn>().ToList());
        }

        protected void Init()
        {
            // Runs first so persisted selections are copied into _headers before the selected
            // writers are gathered.
            RebuildStorage();

            _currentData = new List<Action<StringBuilder, IDevice, string>>();
            // Writer order follows _headers order, matching the header row's column order.
            _headers.Where(header => header.IsSelected).ForEach(header => _currentData.Add(_data[header.Key]));
        }

        protected abstract void RebuildStorage();
        protected abstract void SetSelectedColumns(IEnumerable<IGridColumn> selectedColumns);

        /// <summary>
        /// Keys whose writer emits several values get one header field per value, in the writer's
        /// order: GpsData 4, ExtendedRss 6, and each RxTx rate group 4. Every other key gets its
        /// ColumnName as one field. Changing a writer's field count requires changing the matching
        /// case here.
        /// </summary>
        protected virtual void AppendColumns(MonitorFileColumn header, StringBuilder line, string delimiter)
        {
            switch (header.Key)
            {
                case GlobalConsts.ColumnNames.GpsData:
                    line.Append("GPS Time").Append(delimiter);
                    line.Append("Latitude").Append(delimiter);
                    line.Append("Longitude").Append(delimiter);
                    line.Append("Altitude [m]").Append(delimiter);
                    break;
                case GlobalConsts.ColumnNames.ExtendedRss:
                    line.Append("RSS HBS Ant1 [dBm]").Append(delimiter);
                    line.Append("RSS HSU Ant1 [dBm]").Append(delimiter);
                    line.Append("RSS HBS Ant2 [dBm]").Append(delimiter);
                    line.Append("RSS HSU Ant2 [dBm]").Append(delimiter);
                    line.Append("RSS HBS Ant3 [dBm]").Append(delimiter);
                    line.Append("RSS HSU Ant3 [dBm]").Append(delimiter);
                    break;
                case GlobalConsts.ColumnNames.RxTxRates:
                    // The frame-rate and Mbps headers reuse the Rx/Tx resource texts with a unit
                    // suffix.
                    line.Append(GlobalResource.ctlEthServiceTxt_EthViewRx + "[Fps]").Append(delimiter);
                    line.Append(GlobalResource.ctlEthServiceTxt_EthViewTx + "[Fps]").Append(delimiter);
                    line.Append(GlobalResource.ctlEthServiceTxt_EthViewRx + "[Mbps]").Append(delimiter);
                    line.Append(GlobalResource.ctlEthServiceTxt_EthViewTx + "[Mbps]").Append(delimiter);
                    break;
                case GlobalConsts.ColumnNames.Lan1RxTxRates:
                    line.Append("Lan1 Rx Rate [Fps]").Append(delimiter);
                    line.Append("Lan1 Tx Rate [Fps]").Append(delimiter);
                    line.Append("Lan1 Rx Rate [Mbps]").Append(delimiter);
                    line.Append("Lan1 Tx Rate [Mbps]").Append(delimiter);
                    break;
                case GlobalConsts.ColumnNames.Lan2RxTxRates:
                    line.Append("Lan2 Rx Rate [Fps]").Append(delimiter);
                    line.Append("Lan2 Tx Rate [Fps]").Append(delimiter);
                    line.Append("Lan2 Rx Rate [Mbps]").Append(delimiter);
                    line.Append("Lan2 Tx Rate [Mbps]").Append(delimiter);
                    break;
                    default:
                    line.Append(header.ColumnName).Append(delimiter);
                    break;
            }
           
        }

        /// <summary>
        /// Appends num bare delimiters, leaving that many empty fields so later columns stay
        /// aligned when a device has no value. For example, num 4 yields four empty fields, while
        /// num 0 or less yields none.
        /// </summary>
        protected void AppendCharsWhenNoValue(StringBuilder monitorLine, string delimeter, int num = 1)
        {
            for (int i = 1; i <= num; i++)
            {
                monitorLine.Append(delimeter);
            }
             
        }

        protected virtual void AddIpAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            monitorLine.Append(delimeter)
                    .Append(device.IpParams.IPAddress);
        }

        protected virtual void AddIpV6Action(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            monitorLine.Append(delimeter)
                   .Append(device.IpParams.IPv6Address);
        }

        protected virtual void AddLocationAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            monitorLine.Append(delimeter)
                   .Append(device.Location);
        }

        /// <summary>
        /// A CPE in Operational state is listed by product serial number and any other CPE by name.
        /// A device that is not ICpe gets its name prefixed with "HBS: ".
        /// </summary>
        protected virtual void AddDeviceNameAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;

                if (cpe.LinkState == BLConsts.eCpeStates.Operational)
                {
                    monitorLine.Append(delimeter)
                            .Append(cpe.Product.SerialNumber);
                }
                else
                {
                    monitorLine.Append(delimeter)
                           .Append(cpe.Name);
                }
            }
            else
            {
                monitorLine.Append(delimeter)
                            .Append("HBS: " + device.Name);
            }
        }
        protected void AddRssHbsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;

                // In HBSstandby the value is written as 0 instead of being read from RssData. A
                // non-CPE device gets one empty field.
                if (cpe.LinkState == BLConsts.eCpeStates.HBSstandby)
                {
                    monitorLine.Append(delimeter)
                           .Append(0);
                }
                else
                {
                    monitorLine.Append(delimeter)
                             .Append(cpe.RssData.RssBts);
                }
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        /// <summary>
        /// Same rules as AddRssHbsAction, but the reading shown is RssCpe.
        /// </summary>
        protected void AddRssHsuAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;

                if (cpe.LinkState == BLConsts.eCpeStates.HBSstandby)
                {
                    monitorLine.Append(delimeter)
                           .Append(0);
                }
                else
                {
                    monitorLine.Append(delimeter)
                             .Append(cpe.RssData.RssCpe);
                }
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddTputHbsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                // A remote CPE whose HSU resource type is GEN_IV shows the Gen4BestEffort resource
                // text instead of the limited downlink throughput number.
                var isGen4 = cpe is ICpeRemote && ((ICpeRemote) cpe).HsuResourceType == BLConsts.HsuResourceTypes.GEN_IV;

                monitorLine.Append(delimeter)
                           .Append(isGen4 ? GlobalResource.Gen4BestEffort : cpe.Throughput.LimitedDLThroughput.ToString());
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddTputHsuAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                // As in AddTputHbsAction, but the number shown otherwise is the limited uplink
                // throughput.
                var isGen4 = cpe is ICpeRemote && ((ICpeRemote)cpe).HsuResourceType == BLConsts.HsuResourceTypes.GEN_IV;

                monitorLine.Append(delimeter)
                           .Append(isGen4 ? GlobalResource.Gen4BestEffort : cpe.Throughput.LimitedULThroughput.ToString());
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        /// <summary>
        /// Peak values are written for every CPE, without the GEN_IV substitution that the plain
        /// throughput writers apply.
        /// </summary>
        protected void AddPeakTputHbsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                monitorLine.Append(delimeter)
                           .Append(cpe.Throughput.LimitedPeakDLThroughput);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddPeakTputHsuAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                monitorLine.Append(delimeter)
                           .Append(cpe.Throughput.LimitedPeakULThroughput);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        /// <summary>
        /// Writes four fields in the order Rx frames, Tx frames, Rx bytes, Tx bytes, matching the
        /// RxTxRates header case.
        /// </summary>
        protected virtual void AddRxTxRatesAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.RxRateFrames);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.TxRateFrames);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.RxRateBytes);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.TxRateBytes);
        }
        /// <summary>
        /// Same four-field layout, read from the Lan1 counters.
        /// </summary>
        protected virtual void AddRxTxRatesActionLan1(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.RxRateFramesLan1);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.TxRateFramesLan1);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.RxRateBytesLan1);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.TxRateBytesLan1);
        }
        /// <summary>
        /// Same four-field layout, read from the Lan2 counters.
        /// </summary>
        protected virtual void AddRxTxRatesActionLan2(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.RxRateFramesLan2);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.TxRateFramesLan2);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.RxRateBytesLan2);
            monitorLine.Append(delimeter)
                   .Append(device.TxRxRate.TxRateBytesLan2);
        }
        protected virtual void AddGpsStateAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            // The NA state yields an empty field instead of printing the state name.
            if (device.GeoInformation.GpsState != GpsStates.NA)
            {
                monitorLine.Append(delimeter)
                        .Append(device.GeoInformation.GpsState);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }
        
        protected virtual void AddGpsDataAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            // Position fields are written only in the four fix-type states. Any other state,
            // including NA, yields four empty fields so the four GPS headers stay aligned.
            if (device.GeoInformation.GpsState == GpsStates.Fix
               || device.GeoInformation.GpsState == GpsStates.FixOn
               || device.GeoInformation.GpsState == GpsStates.UsingInternal
               || device.GeoInformation.GpsState == GpsStates.UsingInternalOn)
            {
                monitorLine.Append(delimeter)
                .Append(device.GeoInformation.GpsTime);
                monitorLine.Append(delimeter)
                       .Append(device.GeoInformation.DeviceLatitude);
                monitorLine.Append(delimeter)
                       .Append(device.GeoInformation.DeviceLongitude);
                monitorLine.Append(delimeter)
                       .Append(device.GeoInformation.DeviceAltitude);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 4);
            }
        }

        /// <summary>
        /// Floor for the extended RSS readings: a value of -105 is written as -100, while -95 is
        /// written unchanged.
        /// </summary>
        const int MIN_RSS = -100;

        protected void AddExtendedRssAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                // A standby CPE writes six zeros and returns early, so RssData is not read.
                if (cpe.LinkState == BLConsts.eCpeStates.HBSstandby)
                {
                    for (int i = 0; i < 6; i++)
                    {
                        monitorLine.Append(delimeter).Append(0);
                    }
                    return;
                }

                // Fields alternate Bts and Cpe readings for channels 1 to 3, matching the six
                // ExtendedRss headers.
                monitorLine.Append(delimeter).Append(cpe.RssData.RssBtsCh1 < MIN_RSS ? MIN_RSS : cpe.RssData.RssBtsCh1);
                monitorLine.Append(delimeter).Append(cpe.RssData.RssCpeCh1 < MIN_RSS ? MIN_RSS : cpe.RssData.RssCpeCh1);
                monitorLine.Append(delimeter).Append(cpe.RssData.RssBtsCh2 < MIN_RSS ? MIN_RSS : cpe.RssData.RssBtsCh2);
                monitorLine.Append(delimeter).Append(cpe.RssData.RssCpeCh2 < MIN_RSS ? MIN_RSS : cpe.RssData.RssCpeCh2);
                monitorLine.Append(delimeter).Append(cpe.RssData.RssBtsCh3 < MIN_RSS ? MIN_RSS : cpe.RssData.RssBtsCh3);
                monitorLine.Append(delimeter).Append(cpe.RssData.RssCpeCh3 < MIN_RSS ? MIN_RSS : cpe.RssData.RssCpeCh3);
            }
            else
            {
                // Six empty fields keep non-CPE rows aligned with the six headers.
                AppendCharsWhenNoValue(monitorLine, delimeter, 6);
            }
        }

        protected void AddTypeAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            // The device must implement both ICpe and IMobilityDevice; otherwise one empty field
            // is written.
            if (device is ICpe && device is IMobilityDevice)
            {
                var cpe = device as IMobilityDevice;
                // A new converter is created per call to turn the mobility type into text, with
                // its other arguments passed as null.
                monitorLine.Append(delimeter)
                           .Append(new MobilityTypeConverter().Convert(cpe.MobilityType, null, null, null));
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddLevelAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe && device is IMobilityDevice)
            {
                var cpe = device as IMobilityDevice;
                monitorLine.Append(delimeter)
                       .Append(cpe.MobilityLevel);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddRangeAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                // The range is converted with "Km" as the converter parameter, and the result is
                // written via ToString.
                var strRange =
                    _rangeConverter.Convert(cpe.Range, null, "Km", null)
                        .ToString();

                monitorLine.Append(delimeter)
                     .Append(strRange);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddTimeSlotsDlAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                monitorLine.Append(delimeter)
                       .Append(cpe.NumOfResources.DownLink);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }
        }

        protected void AddTimeSlotsUlAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpe)
            {
                var cpe = device as ICpe;
                monitorLine.Append(delimeter)
                       .Append(cpe.NumOfResources.UpLink);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }

        }

        protected void AddBsaAzimuthAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {

            // The type check is on ICpe, but the azimuth itself comes from the device's
            // GeoInformation.
            if (device is ICpe)
            {
                var s =
                     _bsaAzimuthConverter.Convert(device.GeoInformation.BsaAzimuth, null, null, null).ToString();
                monitorLine.Append(delimeter).Append(s);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter);
            }

        }

        public void Dispose()
        {
            
        }

    }

}
