/*
 * Describes an SNMP-managed device for Swu, extending IDeviceForSwu and IRestorable with identity,
 * connection, security and capability data. ProductId, HwVersion, DeviceBandIds, RadioRevision and
 * similar string attributes match IRestoreParameters by name, though DeviceBandIds is one string
 * here and a list there. File lists keep config, text, Idu and Odu binary files apart from files
 * to upload or delete, and ArrangeCopyDeleteFiles takes a string-to-string map.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface ISnmpBasedDeviceForSwu : IDeviceForSwu, IRestorable
    {
        /// <summary>
        /// SortedDictionary keeps entries ordered by their string key, so iteration follows key
        /// order, not insertion order.
        /// </summary>
        SortedDictionary<String, ISwuDeviceCpeForIndirectConnection> LinkHsusDict { get; set; }

        bool IsFinishedSuccessfully { get; set; }

        bool IsInitialized { get; set; }
        String BackupFileName { get; }
        String SessionId { get; set; }
        String ServiceSetId { get; set; }

        int AgentVersion { get; }

        GlobalConsts.eCPUId CpuType { get; }

        VersionNumber ReleaseNumber { get; set; }

        GlobalConsts.SnmpMode SnmpMode { get; set; }

        DeviceTypeState DeviceTypeState { get; }

        bool SshSftpSupport { get; }

        GlobalConsts.SshProtocol SshProtocol { get; set; }

        RW_Tools.IPeriodicLoggingData PeriodicLoggingData { get; set; }

        GlobalConsts.ActualConnectMode ActualConnectMode { get; set; }

        GlobalConsts.AuthenticationMode AuthMode { get; set; }

        string CurrentBandId { get; }

        string DeviceBandIds { get; }

        string AggregateCapacity { get; }

        string Aes256Encryption { get; }

        string TcSupported { get; }

        string SynceSupported { get; }

        string ProductId { get; }

        string HwVersion { get; }

        string RadioRevision { get; }

        string HbsType { get; set; }

        string Community { get; }

        string SnmpUserName { get; }

        string SnmpPassword { get; }

        double SysUpTime { get; }

        string SysObjectId { get; }

        string ProductName { get; }

        string SerialNumber { get; }

        LinkConnectionTypes ConnectionType { get; }

        double Frequency { get; }

        GlobalConsts.SwuProviderMode ProviderMode { get; set; }

        List<String> FilesToDelete { get; }

        List<String> ConfigFiles { get; }
        List<String> TextFiles { get; }
        List<String> IduBinFiles { get; }
        List<String> OduBinFiles { get; }

        List<String> FilesToUpload { get; }
        RW_Tools.IKpiData KpiData { get; set; }
        bool IsDuoDevice { get; }

        void UpdateOriginalIpAndComuunity();
        void ChangeDeviceSetMode(GlobalConsts.eOduSetModes setMode);
        void ArrangeCopyDeleteFiles(Dictionary<String, String> copyDeleteFilesList);
        void SetMngConnection(String str);
        void GetProductAttributes();
        /// <summary>
        /// GetUpTime reports through a callback that receives the device, unlike UpdateUpTimeValue,
        /// which takes no argument and returns nothing.
        /// </summary>
        void GetUpTime(Action<IDeviceForSwu> callbackFinish);
        void UpdateUpTimeValue();
        void UpdateGen4UpgradeCompStatus();
        
        void SetDisableSecurity(int str);
        bool SecurityModeEnabled { get; }
        

        void UpdateUlcPackageStatus(SwuStatus status);
    }
}
