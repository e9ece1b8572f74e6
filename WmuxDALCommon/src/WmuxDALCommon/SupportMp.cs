/*
 * Feature-support flags for a device, resolved mostly from software-capability entries in
 * SwCapabilitiesFeatures, with protected booleans as fallbacks that derived classes fill. Most
 * computed getters follow one rule: if the dictionary holds an entry for the feature and that
 * entry reports it exists, the entry's IsSupported decides; otherwise the backing field is
 * returned. A few getters combine a field with capabilities using AND or OR, and LinuxSwuSupported
 * uses capabilities alone. The constructor installs an empty dictionary, so until capabilities are
 * loaded every fallback-based getter returns its field.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
	public abstract class SupportMp : Support, ISupportMp
	{
		#region Private fields

		/// <summary>
		/// Fallback values, consulted by their getters only when no existing capability entry is
		/// present for the feature.
		/// </summary>
		protected bool _mobilitySupported;
		private bool _currentRateSupported;
		protected bool _pppoeAndDhcpFilteringSupported; // 27
		protected bool _swuWithoutIpSupported; // 28
		protected bool _httpsSupported; // 31
		protected bool _sha1Supported; // 29
		protected bool _ipv6Supported; // 6
		protected bool _snmpV3Supported;
		protected bool _wifiSupported; // 10
		protected bool _securityModeSupported; // 8
		protected bool _igmpSupported; // 30
		protected bool _syncServiceSupported; // 14
		protected bool _aes256FeatureSupported; // 20
		protected bool _sshSupported; // 24
		protected bool _sfpSupported; // 25
		protected bool _athenticator8021XSupported; // 35
		protected bool _sysLogSupported; // 39
        protected bool _radiusAuthenticationSupported; // 40
        protected bool _dhcpConcatenatedSourcesSupported;
        protected bool _hsuLongNameSupported;
        protected bool _securedSyncSupported; // 45
	    protected bool _securedSwuSupported; // 46
        protected bool _enhancedRadiusSupported; // 33
        protected bool _enhancedSecurityAuthorizationSupported; // 34
	    /// <summary>
	    /// These two flags are combined with OR in ReportOperationsSupported.
	    /// </summary>
	    protected bool _reportOperationsSupported;
	    protected bool _reportOperationsNewVesrionSupported;
        protected bool _strictHttpsSupported; //47

		#endregion

		protected SupportMp()
			: base()
		{
			// Replaces the feature set left by the base constructor with the multipoint-specific
			// type.
			_supportedFeatures = new SupportedFeaturesMp();
            // Starts empty, so FeatureExist is false for every feature and all fallback getters
            // return their fields until entries are added.
            SwCapabilitiesFeatures = new Dictionary<SwFeature, SwFeatureLogic>();
		}

		#region  MIB properties

		public bool PmSupported { get; protected set; }

		public bool VlanSuppoted { get; protected set; }

		public bool AsymmetricSupported { get; protected set; }

		public bool SpectrumSupported { get; protected set; }

		public bool MobilitySupported
	    {
            get
            {
                // Example: a Mobility entry that exists but reports unsupported gives false even
                // if _mobilitySupported is true; with no entry at all the field decides.
                return FeatureExist(SwFeature.Mobility) ? FeatureSupported(SwFeature.Mobility) : _mobilitySupported;
            }
                              
	    }

		public bool GeoInformationSupported { get; protected set; }
		
		public bool Link32Supported { get; protected set; }

		public bool QoSrvSupported { get; protected set; }

		public bool DisablePoe { get; protected set; }

		public bool RestoreBackupConfiguration { get; protected set; }

		public bool ConsecutiveTimeSlots { get; protected set; }

		public bool Qos8Queues { get; protected set; }

		public bool NetworkId { get; protected set; }

		public bool CapacityLicense { get; protected set; }

		public bool DynamicBandwidthAllocation { get; protected set; }

		/// <summary>
		/// Has a public setter, unlike the neighboring flags, so any caller can change it.
		/// </summary>
		public bool PointToPointSupported { get; set; }

		public bool AntennaAutoSelectSupported { get; protected set; }

		public bool SnmpV3Supported
	    {
            get
            {
                return  FeatureExist(SwFeature.SnmpV3) ? FeatureSupported(SwFeature.SnmpV3) : _snmpV3Supported;
            }                           
	    }

		public bool Aes256FeatureSupported
	    {
            get
            {
               return FeatureExist(SwFeature.Aes256) ? FeatureSupported(SwFeature.Aes256) : _aes256FeatureSupported;
            }
	    }

		public bool GpsDataSupported { get; protected set; }

		public bool StrictQosSupported { get; protected set; }

		public bool MultiUserSnmpSupported { get; protected set; }

		public bool IPv6Supported
	    {
            get
            {
                return FeatureExist(SwFeature.IPv6) ? FeatureSupported(SwFeature.IPv6) : _ipv6Supported;
            }
	    }

		public bool BsaAntennaSupported { get; protected set; }

		public bool RssExtSupported { get; protected set; }

		public bool CurrentRateSupported
		{
			get
			{
				return _currentRateSupported;
			}
			protected set
			{
				_currentRateSupported = value;
				// The only flag in this class that raises a change notification when set.
				OnPropertyChanged(() => CurrentRateSupported);
			}
		}

		public bool ManagedChangeBandSupported { get; protected set; }

		public bool AcSupported { get; protected set; }

		public bool WifiSupported
        {
            get
            {
                return FeatureExist(SwFeature.Wifi) ? FeatureSupported(SwFeature.Wifi) : _wifiSupported;
            }
        }

		public bool BsaModeSupported { get; protected set; }

		public bool SshSupported
        {
            get
            {
                return FeatureExist(SwFeature.Ssh) ? FeatureSupported(SwFeature.Ssh) : _sshSupported;
            }
        }

		public bool Lan2Supported { get; protected set; }

		public bool SyncServiceSupported
        {
            get
            {
                // If either of the two sync entries exists, the result is whether either is
                // supported; example: SyncService exists but unsupported and SyncServiceAes absent
                // gives false, ignoring _syncServiceSupported.
                return FeatureExist(SwFeature.SyncService) || FeatureExist(SwFeature.SyncServiceAes) ? 
                    FeatureSupported(SwFeature.SyncService) || FeatureSupported(SwFeature.SyncServiceAes) : _syncServiceSupported;
            }
        }

		/// <summary>
		/// Overrides the inherited member with a setter that only derived classes can call.
		/// </summary>
		public override bool AntennaDescription { get; protected set; }

		public bool SfpSupported
        {
            get
            {
                return FeatureExist(SwFeature.SFP) ? FeatureSupported(SwFeature.SFP) : _sfpSupported;
            }
        }

		public bool CBw7and14Supported { get; protected set; }

		public bool LicensesTableSupported { get; protected set; }

		public bool AutoReAlignmentSupported { get; protected set; }

		public bool RssForMobilitySupported { get; protected set; }

		public bool Gen4Supported { get; protected set; }

		public bool TtlSupported { get; protected set; }

		public bool SecurityModeSupported
        {
            get
            {
                return FeatureExist(SwFeature.SecurityMode) ? FeatureSupported(SwFeature.SecurityMode) : _securityModeSupported;
            }
        }

		public bool RadarMitigationSupported { get; protected set; }

		public bool CompressedChangeBandSupported { get; protected set; }

		public bool Athenticator8021XSupported
        {
            get
            {
                return FeatureExist(SwFeature.Athenticator8021X) ? FeatureSupported(SwFeature.Athenticator8021X) : _athenticator8021XSupported;
            }
        }

	    public bool IgmpSupported
	    {
            get
            {
                return FeatureExist(SwFeature.Igmp) ? FeatureSupported(SwFeature.Igmp) : _igmpSupported;
            }
	    }

	    public bool DelayedSensitivity { get; protected set; }

		public bool SysLogSupported
        {
            get
            {
                return FeatureExist(SwFeature.SysLog) ? FeatureSupported(SwFeature.SysLog) : _sysLogSupported;
            }
        }

        public bool RadiusAuthenticationSupported
        {
            get
            {
                return FeatureExist(SwFeature.RadiusAuthentication) ? FeatureSupported(SwFeature.RadiusAuthentication) : _radiusAuthenticationSupported;
            }
        }

		public bool IsWaitingRequireBeforeOpenSecurity { get; protected set; }

        public bool SwCapabilitySupported { get; protected set; }

        /// <summary>
        /// Auto-property set by derived classes; distinct from She1Supported, which checks the Sha1
        /// capability before falling back to _sha1Supported.
        /// </summary>
        public bool Sha1Supported { get; protected set; }

        public bool ReportOperationsSupported
        {
            get
            {
                // True if either the original or the newer report-operations flag is set; no
                // capability entry is consulted.
                return _reportOperationsSupported || _reportOperationsNewVesrionSupported;
            }
        }

        public bool ReportChangeIpSupported { get; protected set; }

	    public virtual bool MirTclSupported 
        {
            get
            {
                // Always false at this level; derived classes may override it.
                return false;
            }
        }

        public virtual bool SecuredSyncSupported
        {
            get
            {
                return FeatureExist(SwFeature.SecuredSync) ? FeatureSupported(SwFeature.SecuredSync) : _securedSyncSupported;
            }
        }

        public bool SecuredSwuSupported
        {
            get
            {
                return FeatureExist(SwFeature.SecuredSwu) ? FeatureSupported(SwFeature.SecuredSwu) : _securedSwuSupported;
            }
        }

        public bool EnhancedUlcSecuritySupported { get; protected set; }

        public bool BootRevisionSupported { get; protected set; }

        public bool ExtendedImageSupported { get; protected set; }

        public bool EnhancedRadiusAuthorizationSupported 
        {
            get
            {
                // All three must hold, with no fallback: a missing or non-existing capability
                // entry gives false even when the field is true.
                return _enhancedRadiusSupported && FeatureExist(SwFeature.EnhancedRadiusAuthorization) && FeatureSupported(SwFeature.EnhancedRadiusAuthorization);
            }
        }

        public bool EnhancedSecurityAuthorizationSupported 
        {
            get
            {
                return _enhancedSecurityAuthorizationSupported && FeatureExist(SwFeature.EnhancedSecurityAuthorization) && FeatureSupported(SwFeature.EnhancedSecurityAuthorization);
            }
        }

        public bool NewSnmpUserManagementSupported { get; protected set; }

        public bool CarrierDeviceDownloadSupported { get; protected set; }

        public bool RadiusSnmpAuthenticationSupported { get; protected set; }

	    public bool LinuxSwuSupported
	    {
            get
            {
                // No field fallback: without an existing, supported capability entry this is
                // false.
                return FeatureExist(SwFeature.IsVxWorks2Linux) && FeatureSupported(SwFeature.IsVxWorks2Linux);
	        }
	    }

        public bool HsuLongNameSupported
        {
            // True if the field is set or AgentVersion is 0xc50 or 0xc51, so setting the field to
            // false cannot turn it off for those two versions.
            get { return _hsuLongNameSupported || AgentVersion == 0xc50 || AgentVersion == 0xc51; }
            protected set { _hsuLongNameSupported = value; }
        }

        public bool FeatureSupported(SwFeature feature)
        {       
            // Checks the key before indexing, so an unknown feature gives false instead of
            // throwing; it does not look at IsExist.
            return SwCapabilitiesFeatures.ContainsKey(feature) && SwCapabilitiesFeatures[feature].IsSupported();
        }

        public bool PppoeAndDhcpFilteringSupported 
        {
            get
            {
                return FeatureExist(SwFeature.PppoeAndDhcpFiltering) ? FeatureSupported(SwFeature.PppoeAndDhcpFiltering) : _pppoeAndDhcpFilteringSupported;
            }
        }

        public bool SwuWithoutIpSupported
        {
            get
            {
                // Unlike the other getters, only key presence is tested, IsExist is ignored, and
                // the entry's IsCapabilitySupported decides instead of IsSupported.
                if (ContainsKey(SwFeature.SwuWithoutIp))
                {
                    return SwCapabilitiesFeatures[SwFeature.SwuWithoutIp].IsCapabilitySupported();        
                }

                return _swuWithoutIpSupported;
            }
        }

        public bool HttpsSupported
        {
            get
            {
                return FeatureExist(SwFeature.HTTPS) ? FeatureSupported(SwFeature.HTTPS) : _httpsSupported;
            }
        }

        public bool StrictHttpsSupported
        {
            get
            {
                return FeatureExist(SwFeature.StrictHttps) ? FeatureSupported(SwFeature.StrictHttps) : _strictHttpsSupported;
            }
        }

        public bool She1Supported
        {
            get
            {
                return FeatureExist(SwFeature.Sha1) ? FeatureSupported(SwFeature.Sha1) : _sha1Supported;
            }
        }

        #endregion MIB properties

        public bool FullBackupRestoreSupportedByVer { get; protected set; }

        

        public int FeatureSupportedMode(SwFeature feature)
        {
            // Returns -1 when the feature has no entry; otherwise the entry's Mode text must parse
            // as an integer or int.Parse throws.
            return !SwCapabilitiesFeatures.ContainsKey(feature) ? -1 : int.Parse(SwCapabilitiesFeatures[feature].Mode());
        }

        public bool FeatureExist(SwFeature feature)
        {
            // True only when the entry is present and reports that it exists; this is the gate
            // used by most feature getters above.
            return SwCapabilitiesFeatures.ContainsKey(feature) && SwCapabilitiesFeatures[feature].IsExist();
        }

        public bool ContainsKey(SwFeature feature)
        {
            return SwCapabilitiesFeatures.ContainsKey(feature);
        }


        /// <summary>
        /// Always true at this level; derived classes may override it.
        /// </summary>
        public virtual bool IsResyncOnChangeSupportedByVer { get { return true; } 
        
        }


	    /// <summary>
	    /// Publicly settable and not tied to any capability entry or backing field.
	    /// </summary>
	    public bool IsVlanInIGMP { get; set; }

    }

}
