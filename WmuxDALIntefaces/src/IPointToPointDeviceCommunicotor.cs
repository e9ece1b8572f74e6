/*
 * Pairs each update method with an event of the same argument types: MAC address, frequency, HBS
 * and HSU spectrum data, LAN port connection, remote data requests and sync service data. All
 * seven pairs line up this way, so the interface can relay device updates between a caller and
 * subscribers.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface IPointToPointDeviceCommunicotor
    {
        event Action<string> DeviceMacAddressUpdated;
        event Action<double> DeviceFrequencyUpdated;
        event Action<int,double,double> SpectrumHbsCommonDataUpdated;
        event Action<int, double> SpectrumHsuCommonDataUpdated;
        event Action<bool> DeviceLanPortConnectionUpdated;
        event Action<WmuxCommonCS.GlobalConsts.eQueryStages> RemoteDataRequested;
        event Action<bool, bool> SyncServiceDataUpdated;
        void UpdateMacAddress(string stringVal);
        void UpdateDeviceFrequency(double frequency);
        void UpdateHbsSpectrumCommonData(int cbw,double rss, double frequency);
        void UpdateHsuSpectrumCommonData(int cbw, double frequency);
        void UpdateLanPortConnection(bool isEnabled);
        void InsertRemoteDataRequest(WmuxCommonCS.GlobalConsts.eQueryStages query);
        void UpdateSyncServiceData(bool syncESupport, bool tcSupport);
    }
}
