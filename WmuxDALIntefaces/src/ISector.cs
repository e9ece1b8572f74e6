/*
 * Describes a sector as one Bts plus an observable collection of remote Cpes, with operations
 * spanning the whole sector. Many operations take ResultCallback or Action parameters instead of
 * returning values: geo refresh, mobility collection and update, utilization diagnostics, and bulk
 * Hsu VoIP and filtering settings. CpesCollectionUpdated carries a List of ICpeRemote, the same
 * type that UpdateCpesGeoInformationAsync accepts.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using WmuxCommonCS;
using LogoFX.Async;

namespace WmuxDALIntefaces
{
    public interface ISector : IUserDataLayer
    {
        IBtsSector Bts { get; }
        ObservableCollection<ICpeRemote> Cpes { get; }
        void UpdateDevicesGeoLocation(ResultCallback<bool> callback);
        void UpdateDeviceGeoInformation(IDevice device, ResultCallback<bool> callback);
        event Action<List<ICpeRemote>> CpesCollectionUpdated;
        void UpdateCpesGeoInformationAsync(List<ICpeRemote> newItems, Action action);

        List<int> GetMobilityCpeIds(BLConsts.MobilityTypes type, BLConsts.MobilityLevels level);
        void CollectMobilitySettings(Action<IMobilitySettings> callback);
        IMobilitySettings GetMobilitySettingsFromEncryptedFile(String filename);
        void UpdateMobilitySettings(BLConsts.MobilityTypes type, List<BLConsts.MobilityLevels> levels,
                                    IList<int> excludeIds, ResultCallback<bool> callback);

        void GetUtilizationMonitorDiagnosticData(string textDelimiter, ResultCallback<string> callback);
        string GetUtilizationDataForFile();

        void CheckSectorForBandMismatch();

        /// <summary>
        /// Returns the flag and passes back a string through the out parameter, so callers get a
        /// message alongside the result.
        /// </summary>
        bool IsSingleHsuEnabled(out string message);
        
        /// <summary>
        /// The HoRss thresholds are read and written as whole dictionaries keyed by mobility level,
        /// with one int per level.
        /// </summary>
        Dictionary<BLConsts.MobilityLevels, int> GetHoRssThresholdPerLevel();
        void SetHoRssThresholdPerLevel(Dictionary<BLConsts.MobilityLevels, int> thresholds);

        bool IsSectorHasRegisteredAA { get; }
        bool IsSectorHasRegisteredBE { get; }

        void SetVoIpEnabledForAllHsus(ResultCallback<IUIResponse> callback);
        void SetFilteringForAllHsus(BLConsts.DhcpPpoeFiltering filteringMode, ResultCallback<IUIResponse> callback);
    }
}
