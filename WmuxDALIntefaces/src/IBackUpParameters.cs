/*
 * Carries everything one configuration backup records: file path, device address, project type,
 * release, MAC, product and hardware identifiers, current and device band IDs, and the
 * configuration XML with its version. Several capability flags (aggregate capacity, AES-256, TC,
 * SyncE, residential HBS) are held as strings, unlike the bool SshSftpSupport and IsConfigOnly.
 * The SSH protocol, periodic logging mode and extended image mode use GlobalConsts enums, and
 * every member has a setter.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IBackUpParameters
    {
        string FilePath { get; set; }

        string IpAddress { get; set; }

        GlobalConsts.eProjectType ProjectType { get; set; }

        string ReleaseName { get; set; }

        string MacAddress { get; set; }

        string ProductId { get; set; }

        string HwVersion { get; set; }

        string CurrentBandId { get; set; }

        string DeviceBandIds { get; set; }

        string DeviceObjectId { get; set; }

        string BackupConfigurationXml { get; set; }

        string BackupVersion { get; set; }

        string AggregateCapacity { get; set; }

        string Aes256Encryption { get; set; }

        bool SshSftpSupport { get; set; }

        GlobalConsts.SshProtocol SshProtocol { get; set; }

        GlobalConsts.PeriodicLoggingMode PeriodicLoggingMode { get; set; }

        string RadioRevision { get; set; }

        string TcSupported { get; set; }

        string SyncESupported { get; set; }

        string IsResidentialHbs { get; set; }

        bool IsConfigOnly { get; set; }

        GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; set; }

    }
}
