/*
 * Holds the device and release facts collected for a backup. RestoreValidationService.ConstructXml
 * writes many of them as named property elements of the backup descriptor. When HwVersion is a
 * plain integer, ConstructXml rewrites it in place by appending RadioRevision.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public sealed class BackUpParameters : IBackUpParameters
    {
        public string FilePath { get; set; }
        public string IpAddress { get; set; }
        public GlobalConsts.eProjectType ProjectType { get; set; }
        public string ReleaseName { get; set; }
        public string MacAddress { get; set; }
        public string ProductId { get; set; }
        public string HwVersion { get; set; }
        public string CurrentBandId { get; set; }
        /// <summary>
        /// A single string here, written unchanged as band_ids; the validator later splits that
        /// stored value on commas.
        /// </summary>
        public string DeviceBandIds { get; set; }
        public string DeviceObjectId { get; set; }
        public string BackupConfigurationXml { get; set; }
        public string BackupVersion { get; set; }
        public string AggregateCapacity { get; set; }
        public string Aes256Encryption { get; set; }
        public bool SshSftpSupport { get; set; }
        public GlobalConsts.SshProtocol SshProtocol { get; set; }
        public GlobalConsts.PeriodicLoggingMode PeriodicLoggingMode { get; set; }
        public string TcSupported { get; set; }
        public string SyncESupported { get; set; }        
        public string IsResidentialHbs { get; set; }
        public string RadioRevision { get; set; }
        public bool IsConfigOnly { get; set; }
        /// <summary>
        /// Written as its integer value under ExtenedImageMode; NotSupported is stored as Standard.
        /// </summary>
        public GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; set; }
    }
}
