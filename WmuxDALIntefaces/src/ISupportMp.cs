/*
 * Declares the shared capability set that the BTS, CPE and sync capability interfaces extend: many
 * read-only bool flags, one per feature, each answered by the implementing class. Besides the
 * fixed flags, three methods take an SwFeature value, so a feature can be queried without a
 * dedicated property. PointToPointSupported is the one flag with a setter, making it the only
 * capability here that a caller can change on an existing instance.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Inherits AgentVersion and the bindable model interfaces from ISupport, so every BTS, CPE and
    /// sync capability object also carries an agent version.
    /// </summary>
    public interface ISupportMp : ISupport
    {
        bool PmSupported { get; }
        
        bool VlanSuppoted { get; }
        
        bool AsymmetricSupported { get; }
       
        bool SpectrumSupported { get; }
       
        bool QoSrvSupported { get; }
        
        bool MobilitySupported { get; }
       
        bool GeoInformationSupported { get; }
       
        bool Link32Supported { get; }
        
        bool RestoreBackupConfiguration { get; }
       
        bool DisablePoe { get; }

        bool ConsecutiveTimeSlots { get; }
       
        bool Qos8Queues { get; }
       
        bool NetworkId { get; }
       
        bool CapacityLicense { get; }
       
        bool DynamicBandwidthAllocation { get; }
       
        /// <summary>
        /// This is the only settable member of the interface; every other capability flag here is
        /// get-only.
        /// </summary>
        bool PointToPointSupported { get; set; }
       
        bool AntennaAutoSelectSupported { get; }
       
        bool SnmpV3Supported { get; }

        bool Aes256FeatureSupported { get; }
        
        bool GpsDataSupported { get; }
      
        bool StrictQosSupported { get; }
        
        bool TtlSupported { get; }
        
        bool MultiUserSnmpSupported { get; }
        
        bool IPv6Supported { get; }
        
        bool BsaAntennaSupported { get; }
        
        bool RssExtSupported { get; }
       
        bool CurrentRateSupported { get; }
       
        bool ManagedChangeBandSupported { get; }
       
        bool AcSupported { get; }
       
        bool WifiSupported { get; }
       
        bool BsaModeSupported { get; }
       
        bool SshSupported { get; }

        bool Lan2Supported { get; }
       
        bool SyncServiceSupported { get; }
        
        bool AntennaDescription { get; }
       
        bool CBw7and14Supported { get; } 
       
        bool LicensesTableSupported { get; }
       
        bool AutoReAlignmentSupported { get; }
       
        bool SfpSupported { get; }
        
        bool RssForMobilitySupported { get; }
        bool Gen4Supported { get; }
        bool DelayedSensitivity { get; }

        bool SysLogSupported { get; }
        bool RadiusAuthenticationSupported { get; }
        bool SecurityModeSupported { get; }
        bool RadarMitigationSupported { get; }
        bool CompressedChangeBandSupported { get; }
        bool Athenticator8021XSupported { get; }
        bool SwCapabilitySupported { get; }
        bool LinuxSwuSupported { get; }
        /// <summary>
        /// FeatureSupported and FeatureExist answer with a bool for an SwFeature.
        /// FeatureSupportedMode returns an int instead, so a feature can report more than the two
        /// states a bool allows.
        /// </summary>
        bool FeatureSupported(SwFeature feature);
        int FeatureSupportedMode(SwFeature feature);
        bool FeatureExist(SwFeature feature);
        bool SwuWithoutIpSupported { get; }
        bool IgmpSupported { get; }
        bool HttpsSupported { get; }

        bool She1Supported { get; }

        bool PppoeAndDhcpFilteringSupported { get; }

        bool IsWaitingRequireBeforeOpenSecurity { get; }

        bool HsuLongNameSupported { get; }

        bool ReportOperationsSupported { get; }

        bool ReportChangeIpSupported { get; }
        bool SecuredSyncSupported { get; }
        bool SecuredSwuSupported { get; }

        bool EnhancedUlcSecuritySupported { get; }
        bool BootRevisionSupported { get; }

        bool ExtendedImageSupported { get; }

        bool EnhancedRadiusAuthorizationSupported { get; }
        bool EnhancedSecurityAuthorizationSupported { get; }
        bool NewSnmpUserManagementSupported { get; }
        bool CarrierDeviceDownloadSupported { get; }
        bool RadiusSnmpAuthenticationSupported { get; }
        bool StrictHttpsSupported { get; }

        bool FullBackupRestoreSupportedByVer { get; }

        bool IsResyncOnChangeSupportedByVer { get; }
        bool IsVlanInIGMP { get; }
    }
}
