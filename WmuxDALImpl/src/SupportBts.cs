/*
 * Derives device feature flags from a 64-bit support mask and, where available, from software
 * capability records, layering them on the flags already computed by SupportMp.
 * SetSupportedFeatures runs its base version first, then tests single bits of
 * _supportedFeatures.SupportedMask and stores each result in a base property, an inherited field
 * or one of this class's private fields. SetSoftwareCapabilitiesFeatures also runs its base
 * version first, then combines mask bits with FeatureSupported answers for a few flags. It
 * overwrites TtlSupported, so that flag's final value depends on which setter ran last. Most
 * public getters prefer a software capability when FeatureExist reports one and fall back to the
 * cached mask result otherwise.
 */
using System;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
	/// <summary>
	/// Auto-properties and private fields here hold false until the setters run, while getters
	/// backed by FeatureExist can change their answer once software capabilities are present.
	/// </summary>
	public class SupportBts : SupportMp, ISupportBts
	{
		/// <summary>
		/// Mask-derived fallbacks: each private field is written only by SetSupportedFeatures and
		/// read by one getter below, which normally consults it only when FeatureExist reports no
		/// matching software feature.
		/// </summary>
		private bool _hssSupported;
		private bool _limitedEhssSupported;
		private bool _ethHssSupported;
		private bool _atpcSupported;
		private bool _singleHsuModeSupported;
		private bool _linkQualityDetectionSupported;
		private bool _stormProtectionSupported;
		private bool _accurateSpectrumAnalyzer;
		private bool _mirTclSupported;
		private bool _mirTclNewSupported;

		/// <summary>
		/// Returns false without assigning any flag of its own when the base pass fails; otherwise
		/// each flag becomes true exactly when its tested bit is set. Convert.ToBoolean on a long
		/// is true for any nonzero value, so mask &amp; bit works as a bit test: with the bit set
		/// the AND equals the bit value, giving true; with it clear the AND is 0, giving false.
		/// Flags that test the same bit therefore always agree with each other.
		/// </summary>
		public override bool SetSupportedFeatures()
		{
			try
			{
				// The flags below are computed only after the base pass succeeds, so a base
				// failure leaves them at their previous values.
				if (!base.SetSupportedFeatures())
				{
					return false;
				}

				// PmSupported and _hssSupported both come from the EthernetHssSupported bit;
				// _hssSupported is only the fallback for HssSupported.
				base.PmSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.EthernetHssSupported));
				_hssSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.EthernetHssSupported));
				base.VlanSuppoted = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.TrustedVlanBasicSupported));
				base.AsymmetricSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.AsymmetricSchedulingSupported));
				// SpectrumSupported and QoSrvSupported mirror AsymmetricSupported because all
				// three test the AsymmetricSchedulingSupported bit.
				base.SpectrumSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.AsymmetricSchedulingSupported));
				base.QoSrvSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.AsymmetricSchedulingSupported));
				base.GeoInformationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.GeoLocationSupported));
				base.Link32Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.TwoLinksSupported));
				base.DisablePoe = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DisablePOESupported));
				base.RestoreBackupConfiguration = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.RestoreBackupConfigurationSupported));
				RadioFrameSynchSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FrameSynchSupported));
				// ConsecutiveTimeSlots and NetworkId follow RestoreBackupConfigurationSupported,
				// and Qos8Queues follows FrameSynchSupported, the same bits as the two flags just
				// above.
				base.ConsecutiveTimeSlots = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.RestoreBackupConfigurationSupported));
				base.Qos8Queues = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FrameSynchSupported));
				base.NetworkId = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.RestoreBackupConfigurationSupported));
				VlanTpidSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.VlanTpidSupported));
				base.CapacityLicense = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.VlanTpidSupported));
				base.DynamicBandwidthAllocation = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ShapingSupported));
				// One bit, PointToPointSupported, drives four flags here, including the inherited
				// _snmpV3Supported field.
				base.PointToPointSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.PointToPointSupported));
				DelaySensitivitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.PointToPointSupported));
				base.AntennaAutoSelectSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.PointToPointSupported));
				_snmpV3Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.PointToPointSupported));
				_aes256FeatureSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.UCBPSupported));
				UCBPFeatureSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.UCBPSupported));
				base.GpsDataSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.GpsDataSupported));
				// _ethHssSupported is taken from the EncryptSupported bit; EthHssSupported
				// requires it even when a software feature exists.
				_ethHssSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.EncryptSupported));
				base.StrictQosSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.MaxSchedGapSupported));
				// The TtlSupported value set here is provisional: SetSoftwareCapabilitiesFeatures
				// reassigns it from FocusPointSupported and the TtlSupported software feature.
				base.TtlSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.MaxSchedGapSupported));
				base.MultiUserSnmpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.MaxSchedGapSupported));
				_ipv6Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecureOnlySnmp));
				base.BsaAntennaSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.BsaAntennaProfileSupported));
				base.RssExtSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.RssExtSupported));
				base.CurrentRateSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.RssExtSupported));
				base.ManagedChangeBandSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.RssExtSupported));
				base.AcSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.AcSupported));
				// _wifiSupported and _singleHsuModeSupported share the WifiSupported bit; the
				// latter is the fallback for SingleHsuModeSupported.
				_wifiSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WifiSupported));
				_singleHsuModeSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WifiSupported));
				BsaAzimuthSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.BsaAzimuthSupported));
				base.BsaModeSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.BsaModeSupported));
				_sshSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SyncUcdInfoSaveSupported));
				base.Lan2Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SyncUcdInfoSaveSupported));
				_syncServiceSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SyncUcdInfoSaveSupported));
				// IpSecSupported drives WiMaxSupported, the AtpcSupported fallback,
				// RadiusSupported and AntennaDescription; the same bit also gates
				// IsResyncOnChangeSupportedByVer.
				WiMaxSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.IpSecSupported));
				_atpcSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.IpSecSupported));
				RadiusSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.IpSecSupported));
				base.AntennaDescription = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.IpSecSupported));
				_sfpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.LagSupported));
				base.CBw7and14Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.CBw7and14Supported));
				// LicensesTableSupported is forced to false regardless of the mask.
				base.LicensesTableSupported = false;
				base.RssForMobilitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.CBw7and14Supported));
				SurveyViaEval = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				base.Gen4Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FocusPointSupported));
				// DelayedSensitivity is fixed at false, while DelaySensitivitySupported above
				// follows the PointToPointSupported bit.
				base.DelayedSensitivity = false;
				ULCSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.CuDelaySupported));
				// Several flags from here on require a bit (SnmpProxySupported for this one,
				// DebugPortSupported for the next ones) to be set while
				// ExtendedCapabilitySupported is clear; a mask with both DebugPort and
				// ExtendedCapability set yields false for _sysLogSupported,
				// _stormProtectionSupported, _radiusAuthenticationSupported and
				// _accurateSpectrumAnalyzer.
				_linkQualityDetectionSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SnmpProxySupported)) &&
					!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				_sysLogSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DebugPortSupported)) &&
					!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));

				// Equivalent to (DebugPort set and ExtendedCapability clear) or
				// DhcpConcatenatedOptions set; a mask with DebugPort, ExtendedCapability and
				// DhcpConcatenatedOptions all set fails the first test but still gives true
				// through the second branch.
				if (Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DebugPortSupported)) &&
				   !Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported)))
				{
					CommunityFileSupported = true;
				}
				else if (Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DhcpConcatenatedOptionsSupported)))
				{
					CommunityFileSupported = true;
				}
				else
				{
					CommunityFileSupported = false;
				}

				_stormProtectionSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DebugPortSupported)) &&
					!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				_radiusAuthenticationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DebugPortSupported)) &&
					!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				_accurateSpectrumAnalyzer = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DebugPortSupported)) &&
					!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				// The PreCondition bit drives VoiceOverIp, _securityModeSupported and
				// RadarMitigationSupported together.
				VoiceOverIp = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.PreCondition));
				_securityModeSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.PreCondition));
				base.RadarMitigationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.PreCondition));
				base.CompressedChangeBandSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.AVBuildSupported));
				_athenticator8021XSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SntpSupported));
				DhcpOption82Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SntpSupported));
				// SecuredHttpSupported is the widest shared bit: eight flags in a row take its
				// value.
				_igmpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				_swuWithoutIpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				_pppoeAndDhcpFilteringSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				_httpsSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				base.Sha1Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				RadiusAccountingSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				base.IsWaitingRequireBeforeOpenSecurity = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				NasIdetifierSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.SecuredHttpSupported));
				base.SwCapabilitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.L2FilterSupported));
				// DhcpConcatenatedOptionsSupported also feeds _hsuLongNameSupported below and the
				// second CommunityFileSupported branch above; this cached value is the fallback
				// for DhcpConcatenatedSourcesSupported.
				_dhcpConcatenatedSourcesSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DhcpConcatenatedOptionsSupported));
				Mir250Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Mir250Supported));
				_limitedEhssSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.LimitedEhssSupported));
				_hsuLongNameSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.DhcpConcatenatedOptionsSupported));
				// _mobilitySupported shares the GeoLocationSupported bit with
				// GeoInformationSupported.
				_mobilitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.GeoLocationSupported));
				// Tv170Supported counts only with ExtendedCapabilitySupported clear for
				// _reportOperationsSupported, ReportChangeIpSupported and _mirTclSupported, while
				// _reportOperationsNewVesrionSupported and _mirTclNewSupported rely on
				// WlanBasedCloudSyncSupported alone, so MirTclSupported can still be true on a
				// mask with ExtendedCapability set.
				_reportOperationsSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Tv170Supported)) &&
					!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				_reportOperationsNewVesrionSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				base.ReportChangeIpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Tv170Supported)) &&
				!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				_mirTclSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Tv170Supported)) &&
				!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported));
				_mirTclNewSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				// ChangeBand2Supported drives six flags at once, from _securedSyncSupported
				// through ExtendedImageSupported.
				_securedSyncSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ChangeBand2Supported));
				_securedSwuSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ChangeBand2Supported));
				BridgeTableSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ChangeBand2Supported));
				base.EnhancedUlcSecuritySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ChangeBand2Supported));
				base.BootRevisionSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ChangeBand2Supported));
				base.ExtendedImageSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ChangeBand2Supported));
				// WlanBasedCloudSyncSupported drives the enhanced RADIUS and security
				// authorization flags, NewSnmpUserManagementSupported, NewSlaCategoriesSupported,
				// RadiusSnmpAuthenticationSupported and _strictHttpsSupported; setting it also
				// makes IsResyncOnChangeSupportedByVer false.
				_enhancedRadiusSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				_enhancedSecurityAuthorizationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				base.NewSnmpUserManagementSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				NewSlaCategoriesSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				base.RadiusSnmpAuthenticationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				_strictHttpsSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
				base.IsVlanInIGMP = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.VlanInIGMPSupported));
				// The change notification is raised only after every flag is assigned; it is
				// skipped if any step above throws.
				base.NotifyOfPropertiesChange();
			}
			catch (Exception ex)
			{
				// A thrown exception is logged with its stack trace and message and reported as
				// false; flags assigned before the failing line keep their new values and the rest
				// keep their old ones.
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return false;
			}

			return true;
		}

		/// <summary>
		/// Refines a few flags by requiring both a mask bit and a software feature reported by
		/// FeatureSupported; returns false if the base pass fails or anything throws.
		/// </summary>
		public override bool SetSoftwareCapabilitiesFeatures()
		{
			try
			{
				if (!base.SetSoftwareCapabilitiesFeatures())
				{
					return false;
				}

				// RemoteTrapMode and AutoReAlignmentSupported need ExtendedCapabilitySupported
				// set, the opposite of the gating used in SetSupportedFeatures; ExtendedCapability
				// set with L3FilterSupported reported gives RemoteTrapMode true, while
				// ExtendedCapability clear gives false whatever the software feature says.
				RemoteTrapMode = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported)) &&
					FeatureSupported(SwFeature.L3FilterSupported);

				base.AutoReAlignmentSupported = (
					Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.ExtendedCapabilitySupported))
					     && FeatureSupported(SwFeature.OptimalLinkSupported));

				// Overwrites the TtlSupported value that SetSupportedFeatures took from
				// MaxSchedGapSupported; because && short-circuits, FeatureSupported is not queried
				// when FocusPointSupported is clear.
				base.TtlSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FocusPointSupported)) &&
					FeatureSupported(SwFeature.TtlSupported);

				// Within this class DhcpRelaySupported is assigned only here, so it reads false
				// until this method has run.
				DhcpRelaySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FocusPointSupported)) &&
					FeatureSupported(SwFeature.NasMibSupported);

				// Notifies after the reassignments so listeners see the revised TtlSupported and
				// the new flags.
				base.NotifyOfPropertiesChange();
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return false;
			}

			return true;
		}

		/// <summary>
		/// Prefers the EthernetHssSupported software feature when it exists, even if that feature
		/// reports false; the mask-derived _hssSupported is used only when no such feature is
		/// found.
		/// </summary>
		public	bool HssSupported
		{
			get
			{
				if (FeatureExist(SwFeature.EthernetHssSupported))
				{
					return FeatureSupported(SwFeature.EthernetHssSupported);
				}

				return _hssSupported;
			}
		}

		/// <summary>
		/// Same preference rule as HssSupported, keyed on the LimitedBwSupported software feature
		/// with _limitedEhssSupported as the fallback.
		/// </summary>
		public bool LimitedEhssSupported
		{
			get
			{
				if (FeatureExist(SwFeature.LimitedBwSupported))
				{
					return FeatureSupported(SwFeature.LimitedBwSupported);
				}

				return _limitedEhssSupported;
			}
		}

		/// <summary>
		/// Auto-properties with private setters are assigned in this class only by
		/// SetSupportedFeatures and read false before it has run.
		/// </summary>
		public bool RadioFrameSynchSupported { get; private set; }

		public bool VlanTpidSupported { get; private set; }

		public bool DelaySensitivitySupported { get; private set; }

		public bool UCBPFeatureSupported { get; private set; }

		/// <summary>
		/// Protected setters let subclasses assign these too; here they come from the
		/// ChangeBand2Supported and WlanBasedCloudSyncSupported bits.
		/// </summary>
		public bool BridgeTableSupported { get;  protected set; }

		public bool NewSlaCategoriesSupported { get; protected set; }

		/// <summary>
		/// Unlike HssSupported, a present EthernetHssSupported software feature cannot enable this
		/// on its own: the result is true only if the feature is supported and the
		/// EncryptSupported-derived _ethHssSupported is also true; feature true with the field
		/// false gives false.
		/// </summary>
		public bool EthHssSupported
		{
			get
			{
				if (FeatureExist(SwFeature.EthernetHssSupported))
				{
					return FeatureSupported(SwFeature.EthernetHssSupported) && _ethHssSupported;
				}

				return _ethHssSupported;
			}
		}

		/// <summary>
		/// Keyed on the WiFiSupported software feature, falling back to the WifiSupported mask bit
		/// cached in _singleHsuModeSupported.
		/// </summary>
		public bool SingleHsuModeSupported
		{
			get
			{
				if (FeatureExist(SwFeature.WiFiSupported))
				{
					return FeatureSupported(SwFeature.WiFiSupported);
				}

				return _singleHsuModeSupported;
			}
		}

		public bool BsaAzimuthSupported { get; protected set; }

		public bool WiMaxSupported { get; private set; }

		/// <summary>
		/// Uses the IPSecSupported software feature when present, otherwise the IpSecSupported mask
		/// bit cached in _atpcSupported.
		/// </summary>
		public bool AtpcSupported
		{
			get
			{
				if (FeatureExist(SwFeature.IPSecSupported))
				{
					return FeatureSupported(SwFeature.IPSecSupported);
				}

				return _atpcSupported;
			}
		}

		public bool RadiusSupported { get; private set; }

		/// <summary>
		/// In this class RemoteTrapMode is set only by SetSoftwareCapabilitiesFeatures, and
		/// SurveyViaEval only by SetSupportedFeatures from the ExtendedCapabilitySupported bit.
		/// </summary>
		public bool RemoteTrapMode { get; protected set; }

		public bool SurveyViaEval { get; protected set; }

		/// <summary>
		/// Overrides the base answer with an OR of two cached bits and consults no software
		/// feature: true if Tv170Supported was set with ExtendedCapabilitySupported clear, or if
		/// WlanBasedCloudSyncSupported was set.
		/// </summary>
		public override bool MirTclSupported
		{
			get
			{
				return _mirTclSupported || _mirTclNewSupported;
			}
		}

		public bool DhcpRelaySupported { get; protected set; }

		public bool ULCSupported { get; private set; }

		/// <summary>
		/// Keyed on HeartBeatSupported; the fallback is the
		/// SnmpProxySupported-and-not-ExtendedCapability result cached by SetSupportedFeatures.
		/// </summary>
		public bool LinkQualityDetectionSupported
		{
			get
			{
				if (FeatureExist(SwFeature.HeartBeatSupported))
				{
					return FeatureSupported(SwFeature.HeartBeatSupported);
				}

				return _linkQualityDetectionSupported;
			}
		}

		/// <summary>
		/// Keyed on NasQosSupported; falls back to the DebugPort-and-not-ExtendedCapability result.
		/// </summary>
		public bool StormProtectionSupported
		{
			get
			{
				if (FeatureExist(SwFeature.NasQosSupported))
				{
					return FeatureSupported(SwFeature.NasQosSupported);
				}

				return _stormProtectionSupported;
			}
		}

		/// <summary>
		/// Keyed on SessionTimeOut; falls back to the same DebugPort-and-not-ExtendedCapability
		/// result as StormProtectionSupported, so without either software feature the two always
		/// agree.
		/// </summary>
		public bool AccurateSpectrumAnalyzer
		{
			get
			{
				if (FeatureExist(SwFeature.SessionTimeOut))
				{
					return FeatureSupported(SwFeature.SessionTimeOut);
				}

				return _accurateSpectrumAnalyzer;
			}
		}

		public bool CommunityFileSupported { get; protected set; }

		public bool VoiceOverIp { get; protected set; }

		public bool DhcpOption82Supported { get; protected set; }

		/// <summary>
		/// Keyed on DhcpConcatenatedSrcSupported; the inherited _dhcpConcatenatedSourcesSupported
		/// field is the fallback.
		/// </summary>
		public bool DhcpConcatenatedSourcesSupported
		{
			get
			{
				if (FeatureExist(SwFeature.DhcpConcatenatedSrcSupported))
				{
					return FeatureSupported(SwFeature.DhcpConcatenatedSrcSupported);
				}

				return _dhcpConcatenatedSourcesSupported;
			}
		}

		public bool RadiusAccountingSupported { get; private set; }

		public bool NasIdetifierSupported { get; private set; }

		public bool Mir250Supported { get; private set; }

		/// <summary>
		/// Computed from the current mask on every read rather than cached: true only with
		/// IpSecSupported set and WlanBasedCloudSyncSupported clear; both set gives false, IpSec
		/// alone gives true.
		/// </summary>
		public override bool IsResyncOnChangeSupportedByVer
		{
			get
			{
				return Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.IpSecSupported)) &&
					!Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.WlanBasedCloudSyncSupported));
			}
		}
	}
}
