/*
 * Sets out the contract for the software upgrade provider. It is a bindable, disposable
 * single-instance service (ISingletoneService) that holds the device list, the package and backup
 * paths, the reset option, and the busy and progress flags that an upgrade screen binds to.
 * Devices enter through AddDevicesForSwu or the InitDevicesForSwu overloads. They are re-checked
 * against a loaded package with UpdateDevicesStatus, and leave through RemoveDevice,
 * RemoveAllDevices or CleanUp. Events announce validation requests, the end of device loading and
 * of the process, and per-device outcomes for periodic logging and connectivity failures.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using LogoFX.Data;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
namespace WmuxDALIntefaces
{
    public interface ISoftwareUpgradeProvider : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>, ISingletoneService, IDisposable
    {
        #region Events
        event Action OnValidateRequested;
        event Action OnCancelDelayedSwuRequest;
        /// <summary>
        /// The device-specific events pass the ISnmpBasedDeviceForSwu they concern; the other
        /// events carry no arguments.
        /// </summary>
        event Action<ISnmpBasedDeviceForSwu> OnFinishPeriodicLoggingInit;
        event Action<ISnmpBasedDeviceForSwu> OnFinishedDueToConnectivityProblem;
        event Action DevicesLoadingFinished;
        event Action ProcessFinished;
        #endregion Events

        bool IsAddDeviceEnabled { get; set; }
        bool IsAfterSwu { get; set; }
        bool IsCompactMode { get; }
        bool IsBusy { get; set; }
        bool IsLoadingPackage { get; set; }
        bool IsLoadingDevices { get; set; }
        string BackupPath { get; set; }
        string SwuPackagePath { get; set; }
        /// <summary>
        /// DevicesForSwu is an ObservableCollection, so bound views see additions and removals;
        /// BasesList is a plain List and raises no change notification.
        /// </summary>
        ObservableCollection<IDeviceForSwu> DevicesForSwu { get; }
        List<IDeviceForSwu> BasesList { get; }
        SwuResetOption ResetOption { get; set; }
        bool IsSwuInProcess { get; set; }
        bool IsBackupRequired { get; set; }
        bool IsErrorOccured { get; set; }
        SwuProviderMode ProviderMode { get; set; }
        bool IsUlcDeviceExist { get; set; }
        /// <summary>
        /// Unless the caller passes them, authentication defaults to Md5, privacy to Des and SNMP
        /// mode to Auto.
        /// </summary>
        bool AddDevicesForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, AuthenticationMode authMode = AuthenticationMode.Md5, SnmpV3PrivacyMode privMode = SnmpV3PrivacyMode.Des, SnmpMode snmpMode = SnmpMode.Auto);
        bool AddDevicesForSwu(Dictionary<string, IpCommunityPair> dict);
        /// <summary>
        /// This factory has the same authentication and privacy defaults as AddDevicesForSwu. It
        /// also takes a session id, a community type and a capability switch, and its project type
        /// defaults to eProjectType.MP.
        /// </summary>
        IDeviceForSwu CreateDeviceForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, SnmpMode snmpMode, string sessoinId, eCommunityType communityType, bool SwCapabilityEnabled, eProjectType projectType=eProjectType.MP, AuthenticationMode authMode = AuthenticationMode.Md5, SnmpV3PrivacyMode privacyMode = SnmpV3PrivacyMode.Des);
        bool IsReadyForUpgrade{ get; }
        void InitDevicesForSwu(List<IpCommunityPair> initials);
        void InitDevicesForPeriodicLogging(ApiParams initials);
        void InitDevicesForSwu();
        void RemoveDevice(IDeviceForSwu device);
        void RemoveAllDevices();
        void UpdateDevicesStatus(eProjectType packageProjectType, bool gen4CompatbilityValidation, bool isUlcPackageExist, bool isUlcDuoPackageExist, VersionNumber packageVersion);
        bool SaveDeviceConfiguration(string fileName);
        void CleanUp();

        void ValidateCorrectInput();

        /// <summary>
        /// Delayed-upgrade state: the chosen flag, the delay time and the in-process flags.
        /// CancelDelayedSwuRequest sits alongside the OnCancelDelayedSwuRequest event declared
        /// above.
        /// </summary>
        bool IsDelayedSwuChosen { get; set; }
        int TimeForDelay { get; set; }
        bool DelayedSwuInProcess { get; set; }
        bool DelayedSwuInWaitAllDevicesUpTimeMoreThan3Minutes { get; set; }
        string BusyText { get; set; }
        void CancelDelayedSwuRequest();

        bool IsIndirectMode { get; }

        bool ContainsReadonlyDevices();
        bool IsDuoUpgradeValid(ISnmpBasedDeviceForSwu device, VersionNumber packageVersion);
    }
}
