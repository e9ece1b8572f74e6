/*
 * Passes device updates on as events: each Update or Insert method raises the matching event with
 * its arguments when that event has subscribers, and does nothing when it has none. It keeps no
 * state, so a value sent before anyone subscribes is never delivered later.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Helpers
{
    internal class PointToPointDeviceCommunicotor : IPointToPointDeviceCommunicotor
    {
        /// <summary>
        /// Raised by UpdateMacAddress with the new MAC text.
        /// </summary>
        public event Action<string> DeviceMacAddressUpdated;

        public event Action<double> DeviceFrequencyUpdated;

        /// <summary>
        /// The arguments come in the order cbw, rss, frequency, as passed to
        /// UpdateHbsSpectrumCommonData.
        /// </summary>
        public event Action<int, double, double> SpectrumHbsCommonDataUpdated;

        public event Action<int, double> SpectrumHsuCommonDataUpdated;

        public event Action<bool> DeviceLanPortConnectionUpdated;

        /// <summary>
        /// Raised by InsertRemoteDataRequest with the query stage requested.
        /// </summary>
        public event Action<GlobalConsts.eQueryStages> RemoteDataRequested;

        /// <summary>
        /// The first flag is syncESupport and the second is tcSupport.
        /// </summary>
        public event Action<bool, bool> SyncServiceDataUpdated;

        public void UpdateMacAddress(string macAddress)
        {
            // The null check skips the call when no handler is attached; the other methods follow
            // the same rule.
            if (DeviceMacAddressUpdated != null)
            {
                DeviceMacAddressUpdated(macAddress);
            }
        }

        public void UpdateDeviceFrequency(double frequency)
        {
            if (DeviceFrequencyUpdated != null)
            {
                DeviceFrequencyUpdated(frequency);
            }
        }

        public void UpdateHbsSpectrumCommonData(int cbw, double rss, double frequency)
        {
            if (SpectrumHbsCommonDataUpdated != null)
            {
                SpectrumHbsCommonDataUpdated(cbw, rss, frequency);
            }
        }

        public void UpdateHsuSpectrumCommonData(int cbw, double frequency)
        {
            if (SpectrumHsuCommonDataUpdated != null)
            {
                SpectrumHsuCommonDataUpdated(cbw, frequency);
            }
        }

        public void UpdateLanPortConnection(bool isEnabled)
        {
            if (DeviceLanPortConnectionUpdated != null)
            {
                DeviceLanPortConnectionUpdated(isEnabled);
            }
        }

        public void InsertRemoteDataRequest(GlobalConsts.eQueryStages query)
        {
            if (RemoteDataRequested != null)
            {
                RemoteDataRequested(query);
            }
        }

        public void UpdateSyncServiceData(bool syncESupport, bool tcSupport)
        {
            if (SyncServiceDataUpdated != null)
            {
                SyncServiceDataUpdated(syncESupport, tcSupport);
            }
        }
    }
}
