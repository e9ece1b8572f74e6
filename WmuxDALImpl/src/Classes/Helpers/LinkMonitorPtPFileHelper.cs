/*
 * Writes the values of a point-to-point link into a monitor line, column by column, for both ends
 * of the link: the BTS stored at construction and the CPE passed in as the device. It overrides
 * the per-column append actions of LinkMonitorFileHelper, and the shared converters and
 * AppendCharsWhenNoValue come from that base. Every value written here is preceded by the
 * delimiter, so each column group carries its own separators. Paired columns write the BTS value
 * first and the CPE value second. The rate, GPS and performance columns each draw on a single
 * side.
 */
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Helpers
{
    internal class LinkMonitorPtPFileHelper : LinkMonitorFileHelper
    {
        /// <summary>
        /// BTS end of the link, set once in the constructor. Its properties are read each time a
        /// line is built, so every line shows the BTS values current at that moment.
        /// </summary>
        private IBtsPtp _bts;

        public LinkMonitorPtPFileHelper(IBtsPtp bts)
        {
            _bts = bts;
        }

        /// <summary>
        /// Writes two fields, the BTS name and then the CPE name. A device that is not ICpePtp only
        /// gets a logged warning and writes no fields, so that line has no entries for this column.
        /// </summary>
        protected override void AddDeviceNameAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var cpe = device as ICpePtp;
                monitorLine.Append(delimeter).Append(_bts.Name);
                monitorLine.Append(delimeter).Append(cpe.Name);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddDeviceNameAction()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// Same BTS-then-CPE pairing for the IPv4 addresses, taken from each side's IpParams. A
        /// device that is not ICpePtp is logged and adds nothing.
        /// </summary>
        protected override void AddIpAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var cpe = device as ICpePtp;
                monitorLine.Append(delimeter).Append(_bts.IpParams.IPAddress);
                monitorLine.Append(delimeter).Append(cpe.IpParams.IPAddress);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddIpAction()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// IPv6 counterpart of AddIpAction, with the same pairing order and the same handling of a
        /// device that is not ICpePtp.
        /// </summary>
        protected override void AddIpV6Action(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var cpe = device as ICpePtp;
                monitorLine.Append(delimeter).Append(_bts.IpParams.IPv6Address);
                monitorLine.Append(delimeter).Append(cpe.IpParams.IPv6Address);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddIpV6Action()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// Writes two location fields, BTS then CPE. A device that is not ICpePtp is logged and
        /// adds nothing.
        /// </summary>
        protected override void AddLocationAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var cpe = device as ICpePtp;
                monitorLine.Append(delimeter).Append(_bts.Location);
                monitorLine.Append(delimeter).Append(cpe.Location);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddLocationAction()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// Writes eight fields that alternate BTS and CPE for each counter, in the order Rx frames,
        /// Tx frames, Rx bytes, Tx bytes. For example, field 5 is the BTS RxRateBytes and field 6
        /// is the CPE RxRateBytes.
        /// </summary>
        protected override void AddRxTxRatesAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var cpe = device as ICpePtp;
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.RxRateFrames);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.RxRateFrames);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.TxRateFrames);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.TxRateFrames);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.RxRateBytes);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.RxRateBytes);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.TxRateBytes);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.TxRateBytes);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddRxTxRatesAction()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// Same eight-field layout and order as AddRxTxRatesAction, using the Lan1 counters of each
        /// side.
        /// </summary>
        protected override void AddRxTxRatesActionLan1(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var cpe = device as ICpePtp;
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.RxRateFramesLan1);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.RxRateFramesLan1);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.TxRateFramesLan1);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.TxRateFramesLan1);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.RxRateBytesLan1);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.RxRateBytesLan1);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.TxRateBytesLan1);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.TxRateBytesLan1);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddRxTxRatesActionLan1()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// Same eight-field layout as AddRxTxRatesAction, using the Lan2 counters.
        /// </summary>
        protected override void AddRxTxRatesActionLan2(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var cpe = device as ICpePtp;
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.RxRateFramesLan2);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.RxRateFramesLan2);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.TxRateFramesLan2);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.TxRateFramesLan2);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.RxRateBytesLan2);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.RxRateBytesLan2);
                monitorLine.Append(delimeter).Append(_bts.TxRxRate.TxRateBytesLan2);
                monitorLine.Append(delimeter).Append(cpe.TxRxRate.TxRateBytesLan2);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddRxTxRatesActionLan2()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// Ignores the device argument and always reads the BTS rate. The cast requires the BTS
        /// TxRxRate to implement ITxRxRateExtended; any other type throws InvalidCastException
        /// here.
        /// </summary>
        protected override void AddRateHbsAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            var rateExtended = (ITxRxRateExtended)_bts.TxRxRate;
            // Passes RateIndex, CurrentCbwInd and IsSgi to the converter as one object array in
            // that order, and writes the converted text as a single field.
            var value = _mscIndexConverter.Convert(new object[] { rateExtended.RateIndex, rateExtended.CurrentCbwInd, rateExtended.IsSgi }, null, null, null).ToString();
            monitorLine.Append(delimeter).Append(value);
        }

        /// <summary>
        /// Reads GPS from whichever end is local: the device itself when IsLocal is true, otherwise
        /// the BTS. An Invalid state writes no state text; it calls AppendCharsWhenNoValue for one
        /// slot instead.
        /// </summary>
        protected override void AddGpsStateAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            var localDevice = device.IsLocal ? device : _bts;
            if (localDevice.GeoInformation.GpsState != GpsStates.Invalid)
            {
                monitorLine.Append(delimeter).Append(localDevice.GeoInformation.GpsState);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 1);
            }
        }

        /// <summary>
        /// Time, latitude, longitude and altitude are written only when the state is Fix3D. Every
        /// other state passes 4 to AppendCharsWhenNoValue, the same count of fields that the Fix3D
        /// branch writes.
        /// </summary>
        protected override void AddGpsDataAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            var localDevice = device.IsLocal ? device : _bts;
            if (localDevice.GeoInformation.GpsState == GpsStates.Fix3D)
            {
                monitorLine.Append(delimeter).Append(localDevice.GeoInformation.GpsTime);
                monitorLine.Append(delimeter).Append(localDevice.GeoInformation.DeviceLatitude);
                monitorLine.Append(delimeter).Append(localDevice.GeoInformation.DeviceLongitude);
                monitorLine.Append(delimeter).Append(localDevice.GeoInformation.DeviceAltitude);
            }
            else
            {
                AppendCharsWhenNoValue(monitorLine, delimeter, 4);
            }
        }

        /// <summary>
        /// Writes one field for the CPE only: the device's Ethernet is cast to IEthernetCpe and its
        /// SyncEPerformance goes through the sync converter with "synce perf state" as the
        /// parameter. A device that is not ICpePtp is logged and adds nothing.
        /// </summary>
        protected override void AddSyncEPerformanceAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var status = _syncServiceConverter.Convert(((IEthernetCpe)device.Ethernet).SyncEPerformance, null, "synce perf state", null).ToString();
                monitorLine.Append(delimeter).Append(status);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddSyncEPerformanceAction()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }

        /// <summary>
        /// Same as AddSyncEPerformanceAction, but converts TcPerformance with "tc perf state" as
        /// the parameter.
        /// </summary>
        protected override void AddTcPerformanceAction(StringBuilder monitorLine, IDevice device, string delimeter)
        {
            if (device is ICpePtp)
            {
                var status = _syncServiceConverter.Convert(((IEthernetCpe)device.Ethernet).TcPerformance, null, "tc perf state", null).ToString();
                monitorLine.Append(delimeter).Append(status);
            }
            else
            {
                ErrorLogger.addToLog("wrong device received on AddTcPerformanceAction()", "class LinkMonitorPtPFileHelper", LogLevel.Warning);
            }
        }
    }
}
