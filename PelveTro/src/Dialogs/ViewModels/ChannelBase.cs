/*
 * Backs an air-interface settings page for several device kinds and holds the page's editable
 * values alongside the device's last known values. The constructor builds sub view models
 * according to which device interfaces the device implements. InitPageFields then loads the device
 * values into the properties. When changes are applied, AddDirtyValuestToSetList stages only
 * values that differ from that baseline, and SetDirtyAttributes sends them. A staged channel
 * bandwidth goes in a second request after the first one succeeds. UpdateInitialValues then makes
 * the sent values the new baseline.
 */
using AntennaAlignment = WmuxDALIntefaces.AntennaAlignment;
using System;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Async;
using WmuxBusinessLogic;
using PelveTro.Dialogs.ViewModels.Pages;

namespace PelveTro.Dialogs.ViewModels
{
	/// <summary>
	/// Subclasses supply IsCbwDirty and set m_channelBandwidth; both decide whether WiMax settings
	/// are re-sent.
	/// </summary>
	internal abstract class ChannelBase : PageViewModel
	{
		protected IList<IChannelBandwith> m_cbwList;
		protected int m_channelBandwidth;
		protected double m_resolution;
		protected string m_initialSectorId;
		/// <summary>
		/// Not assigned in this class; every read checks for null, so while it stays null the delay
		/// sensitivity, secured sync, UCBP and backwards compatibility values are neither loaded
		/// nor written back.
		/// </summary>
		protected IGlobalDataBts m_globalData;

		protected List<string> m_delaySensitivityList;
		protected GlobalConsts.DelaySensitivities m_currentDelaySensitivity;

		protected GlobalConsts.SecuritySyncTypes m_currentSecuritySyncType;
		protected List<string> m_securitySyncTypeList;

		private bool _isDelaySensitivityFeatureVisible;

		private UCBPControlViewModel m_ucbpFeature;

		private List<string> _atpcModes;
		private AtpcModes _atpcMode;
		protected List<IAtpcRate> _atpcRatesRss;
		private int _atpcRate;
		/// <summary>
		/// Not assigned in this class, yet read whenever IsAtpcSupported is true; its Mode and Rate
		/// are the baseline that AtpcMode and AtpcRate are compared with.
		/// </summary>
		protected IAtpc _atpcConfig;

 
		protected WiMaxConfigViewModel _wiMaxConfig;

		protected BeRatioViewModel _beRatio;

		private bool _isBackwardsCompatibilityModeEnabled;

		protected LinkQualityDetectionHbsConfigViewModel _linkQualityDetection;

		protected bool IsAcsEnabled
		{
			get;
			set;
		}

		protected ChannelBase(IDevice device)
			: base(device)
		{
			SectorIdControl = new SectorIdViewModel(m_device) { IsSmallControl = false };
			Name = GlobalResource.ConfigPageAirInterface;
			// The wait is longer when Link32Supported is set.
			DelayedResyncWaitingTime = m_device.Support.Link32Supported ? 12000 : 7000;

			m_delaySensitivityList = new List<string>
				{
					GlobalResource.DelaySensitivity_DelaySensitive,
					GlobalResource.DelaySensitivity_ThroughputOptimized
				};

			m_securitySyncTypeList = new List<string>
				{
					GlobalResource.SecuredSyncType_Regular,
					GlobalResource.SecuredSyncType_NetworkId
				};

			// The UCBP and WiMax view models exist only for IBts devices and stay null otherwise;
			// IsUcbpSupported tests for IBts before touching m_ucbpFeature.
			if (m_device is IBts)
			{
				m_ucbpFeature = new UCBPControlViewModel(m_device as IBts);
				WiMaxConfigViewModel = new WiMaxConfigViewModel(m_device as IBts);
			}

			_atpcModes = new List<string>
				{
					GlobalResource.genTxtDisabled,
					GlobalResource.AtpcStatic,
					GlobalResource.AtpcDynamic
				};

			if (m_device is IBtsSector)
			{
				var NewMeDevice = m_device as IBtsSector;
				// Rates are fetched only when ATPC is supported and the mode is not Dfs; the list
				// uses the channel bandwidth at construction time, and a failure is logged and
				// swallowed, leaving the list null.
				if (NewMeDevice.Support.AtpcSupported && NewMeDevice.Atpc.Mode != WmuxDALIntefaces.AtpcModes.Dfs)
				{
					try
					{
						_atpcRatesRss = NewMeDevice.Atpc.GetRatesRssList(NewMeDevice.ChannelManager.ChannelBW);
					}
					catch (Exception e)
					{
						ErrorLogger.addToLog(e.Message, e.StackTrace);
					}
				}

				if (NewMeDevice.Support.Gen4Supported)
					_beRatio = new BeRatioViewModel(NewMeDevice);
				if (NewMeDevice.Support.LinkQualityDetectionSupported)
					_linkQualityDetection = new LinkQualityDetectionHbsConfigViewModel(NewMeDevice);
			}

		}

		#region source pattern

		/// <summary>
		/// Stages the changed values, then sends them; the callback gets the first response on
		/// error, or after a clean send with no pending bandwidth.
		/// </summary>
		internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
		{
			AddDirtyValuestToSetList();
			m_device.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLSendReq,
				(e) =>
				{
					if (e != null && e.Error == null)
					{
						// A staged ChannelBW is held back and sent alone, and only after the other
						// changes were accepted.
						if (SharedDataHelper != null && SharedDataHelper.HasObjectToSet(MibAttributes.ChannelBW))
						{
							SendAdditionalSet(callback);
						}
						else
						{
							UpdateInitialValues();
							callback(e);
						}

					}
					else
						callback(e);
				});
		}

		/// <summary>
		/// Writes the held bandwidth value and sends it; the baseline is refreshed only on success,
		/// but the callback always receives this second response.
		/// </summary>
		private void SendAdditionalSet(ResultCallback<IUIResponse> callback)
		{
			var dataToSet = SharedDataHelper.GetObjectToSet(MibAttributes.ChannelBW);
			m_device.SetAttributeData(dataToSet.MibName, (int)dataToSet.Value, dataToSet.Index);
			m_device.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLSendReq,
				(ev) =>
				{
					if (ev != null && ev.Error == null)
					{
						UpdateInitialValues();
					}

					callback(ev);
				});
		}

		/// <summary>
		/// Chooses the sector ID mode, then loads each supported feature's current values. For
		/// example, a NetworkId-capable IBts that is not IBtsPtp gets Hbs, while an IBtsPtp gets
		/// Bts or Mobile depending on SecuredSyncSupported.
		/// </summary>
		protected override void InitPageFields()
		{
			if (!m_device.Support.NetworkId || m_device is IBtsPtp)
			{
				SectorIdControl.Mode = m_device.Support.SecuredSyncSupported ? SectorIdModes.Bts : SectorIdModes.Mobile;
			}
			else if (m_device is IBts)
			{
				SectorIdControl.Mode = SectorIdModes.Hbs;
			}
			else
            {
				// On a device that is neither BTS kind, residential or fixed HSU mobility types
				// and ICpePtp devices get Hbs; every other device gets Mobile.
				if (m_device is IMobilityDevice && (GlobalMethods.IsResidentialHsu((m_device as IMobilityDevice).MobilityTypeInCpe) ||
					GlobalMethods.IsFixedHsu((m_device as IMobilityDevice).MobilityTypeInCpe)))
					SectorIdControl.Mode = SectorIdModes.Hbs;
				else if (m_device is ICpePtp)
					SectorIdControl.Mode = SectorIdModes.Hbs;
				else 
					SectorIdControl.Mode = SectorIdModes.Mobile;
            }

			// A null device sector ID is kept as an empty string, so the sector ID control never
			// receives null.
			m_initialSectorId = m_device.SectorId ?? string.Empty;
			SectorIdControl.FullSectorId = m_initialSectorId;

			if (IsDelaySensitivityFeatureVisible && m_device is IBts && m_globalData != null)
			{
				CurrentDelaySensitivity = m_globalData.DelaySensitivity;
			}

			if (IsSecuredSyncVisible && m_device is IBts && m_globalData != null)
			{
				CurrentSecuredSyncType = m_globalData.SecuritySyncType;
			}

			if (IsUcbpSupported && m_device is IBts && m_globalData != null)
			{
				UCBPControl.SharingPercentage = m_globalData.SharingPercentage;
				UCBPControl.MinCSLengthValue = m_globalData.MinCSLength;
				UCBPControl.ResetChanges();

				// Raised so the view re-reads IsUcbpSupported after the UCBP values are loaded.
				NotifyOfPropertyChange(() => IsUcbpSupported);
			}

			if (m_globalData != null)
			{
				IsBackwardsCompatibilityModeEnabled = m_globalData.Gen4BackwardsCompatibilityState;
			}

			if (IsAtpcSupported)
			{
				// Copies the device ATPC values into the editable properties, so nothing is dirty
				// until the user changes them.
				AtpcMode = _atpcConfig.Mode;
				AtpcRate = _atpcConfig.Rate;
			}

			if (IsResourceAllocationRequired)
			{
				BeRatio.Refresh(m_device as IBtsSector);
			}

			if (IsLinkQualityDetectionSupported)
			{
				LinkQualityDetection.Refresh(m_device as IBtsSector);
			}
		}

		// adding this function to set the operation channel parameter in the cpe.
		protected virtual void SetFreqForCpeWhenInAlignment(string operationChannel)
		{
			if ((m_device is IBtsPtp) && IoC.Get<IDataAccess>().PtpDataLayer.Cpe.IsAccessible)
			{
				if (InAlignmentState(IoC.Get<IDataAccess>().PtpDataLayer.Cpe) || IoC.Get<IDataAccess>().PtpDataLayer.Cpe.Antenna.IsReAlignmentOnStartupEnabled)
				{
					ICpePtp cpe = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
					cpe.SetAttributeData(MibAttributes.OperationChannel, operationChannel, 0);
					cpe.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLSendReq, null);
				}
			}
		}
		/// <summary>
		/// True only for the five alignment statuses listed; any other status, including a finished
		/// alignment, gives false.
		/// </summary>
		protected bool InAlignmentState(ICpePtp cpe)
		{
			return ((cpe.Antenna.AntennaAlignmentState == AntennaAlignment.DeviceAlignmentStatuses.FineAziWithFreezeInitiator)				 ||
					(cpe.Antenna.AntennaAlignmentState == AntennaAlignment.DeviceAlignmentStatuses.CoarseAzi)						 ||
					(cpe.Antenna.AntennaAlignmentState == AntennaAlignment.DeviceAlignmentStatuses.CoarseElevation   )						 ||
					(cpe.Antenna.AntennaAlignmentState == AntennaAlignment.DeviceAlignmentStatuses.FineAZIResponder)						 ||
					(cpe.Antenna.AntennaAlignmentState == AntennaAlignment.DeviceAlignmentStatuses.FineElevationResponder));
		}
		/// <summary>
		/// Turns the values just sent into the new baseline, so the next AddDirtyValuestToSetList
		/// finds no difference until the user edits again.
		/// </summary>
		internal override void UpdateInitialValues()
		{
			base.UpdateInitialValues();
			if (WiMaxConfigViewModel != null && IsWiMaxSupported)
			{
				WiMaxConfigViewModel.UpdateInitialValues(m_channelBandwidth);
			}

			if (IsAtpcSupported)
			{
				_atpcConfig.UpdateValues(AtpcMode, AtpcRate);
			}

			if (IsResourceAllocationRequired)
			{
				BeRatio.UpdateInitialValues();
			}

			if (m_globalData != null)
			{
				// Writing back here makes the comparison in AddDirtyValuestToSetList see no change
				// on the next apply.
				m_globalData.Gen4BackwardsCompatibilityState = IsBackwardsCompatibilityModeEnabled;
			}

			if (IsLinkQualityDetectionSupported)
			{
				LinkQualityDetection.UpdateInitialValues();
			}
		}

		/// <summary>
		/// Stages attribute writes only for values that differ from their baseline; the device
		/// sends them later in SetDirtyAttributes.
		/// </summary>
		protected override void AddDirtyValuestToSetList()
		{
			base.AddDirtyValuestToSetList();

			if (IsAtpcSupported)
			{
				// The rate is ignored in Static mode. For example, if the mode stays Static and
				// the rate changes, nothing is written; if the mode changes from Static to Dynamic
				// and the rate also changes, both attributes are written.
				if (AtpcMode != _atpcConfig.Mode || (AtpcMode != WmuxDALIntefaces.AtpcModes.Static && AtpcRate != _atpcConfig.Rate))
				{
					if (AtpcMode != _atpcConfig.Mode)
					{
						m_device.SetAttributeData(MibAttributes.AtpcMode, (int)AtpcMode, 0);
					}

					if (AtpcMode != WmuxDALIntefaces.AtpcModes.Static && AtpcRate != _atpcConfig.Rate)
					{
						m_device.SetAttributeData(MibAttributes.AtpcPowerMode, AtpcRate, 0);
					}
				}
			}

			if (m_globalData != null && m_globalData.Gen4BackwardsCompatibilityState != IsBackwardsCompatibilityModeEnabled)
			{
				// The bool is sent as the integer value of the Enabled or Disabled state.
				m_device.SetAttributeData(MibAttributes.Gen4BackwardsSupport,
					(IsBackwardsCompatibilityModeEnabled ? (int)GlobalConsts.BackwardsCompatibilityModeState.Enabled : (int)GlobalConsts.BackwardsCompatibilityModeState.Disabled), 0);
			}

			if (WiMaxConfigViewModel != null && IsWiMaxSupported)
			{
				// WiMax data is re-sent when the bandwidth changed even if the WiMax settings did
				// not, and the flag tells it which case applies.
				if (WiMaxConfigViewModel.IsDirty || IsCbwDirty)
				{
					WiMaxConfigViewModel.SetData(m_channelBandwidth, IsCbwDirty);
				}
			}

			if (IsResourceAllocationRequired && BeRatio != null)
			{
				BeRatio.SetData();
			}

			if (IsLinkQualityDetectionSupported && LinkQualityDetection != null)
			{
				LinkQualityDetection.SetData();
			}
		}

		public override void OnActivate()
		{
			base.OnActivate();
			if (IsWiMaxSupported)
			{
				// The alerts are checked against the current bandwidth each time the page becomes
				// active.
				_wiMaxConfig.CheckWimaxAlerts(m_channelBandwidth);
			}
		}

		#endregion

		#region Viewmodel section

		/// <summary>
		/// Implemented by subclasses to report whether the channel bandwidth differs from the
		/// device value.
		/// </summary>
		protected abstract bool IsCbwDirty { get; }

			#region Minislot Length Configuration

		public double ChannelResolution
		{
			get { return m_resolution; }
			set
			{
				m_resolution = value;
				NotifyOfPropertyChange(() => ChannelResolution);
			}
		}

			#endregion

			#region SectorId Configuration

		public bool VisibilitySectorIdView
		{
			get { return SectorIdControl.IsSectorIdVisible; }
			set { SectorIdControl.IsSectorIdVisible = value; }
		}

		public SectorIdViewModel SectorIdControl { get; set; }

		/// <summary>
		/// The sector ID control follows the page's validation flag only while it is visible.
		/// </summary>
		internal override bool ValidationEnabled
		{
			get
			{
				return m_beginValidation;
			}
			set
			{
				m_beginValidation = value;
				if (SectorIdControl.IsSectorIdVisible) SectorIdControl.ValidationEnabled = value;
			}
		}

			#endregion

		#region Delay Sensitivity

		public GlobalConsts.DelaySensitivities CurrentDelaySensitivity
		{
			get
			{
				return m_currentDelaySensitivity;
			}
			set
			{
				m_currentDelaySensitivity = value;
				NotifyOfPropertyChange(() => CurrentDelaySensitivity);
			}
		}

		public List<string> DelaySensitivityList
		{
			get { return m_delaySensitivityList; }
		}

		#endregion

		#region SecuredSync

		public List<string> SecuritySyncTypeList
		{
			get { return m_securitySyncTypeList; }
		}

		public GlobalConsts.SecuritySyncTypes CurrentSecuredSyncType
		{
			get
			{
				return m_currentSecuritySyncType;
			}
			set
			{
				m_currentSecuritySyncType = value;
				NotifyOfPropertyChange(() => CurrentSecuredSyncType);
			}
		}

		/// <summary>
		/// Requires the feature flag, an IBts device and device support; any one missing gives
		/// false.
		/// </summary>
		public bool DelaySensitivitySupported
		{
			get
			{
				if (!IsDelaySensitivityFeatureVisible)
					return false;

				if (!(m_device is IBts))
					return false;

				var cBts = m_device as IBts;

				return cBts.Support.DelaySensitivitySupported;
			}
		}

		/// <summary>
		/// False for any device that is not an IBts.
		/// </summary>
		public bool IsSecuredSyncVisible
		{
			get
			{
				IBts bTs = m_device as IBts;
				return (bTs != null) ? bTs.Support.SecuredSyncSupported : false;
			}
		}

		public bool IsDelaySensitivityFeatureVisible
		{
			get
			{
				return _isDelaySensitivityFeatureVisible;
			}
			set
			{
				_isDelaySensitivityFeatureVisible = value;
				NotifyOfPropertyChange(() => IsDelaySensitivityFeatureVisible);
			}
		}

		#endregion

		#region UCBP

		/// <summary>
		/// The type check comes first, so the null UCBP view model of a non-IBts device is never
		/// read.
		/// </summary>
		public bool IsUcbpSupported
		{
			get { return (m_device is IBts) && m_ucbpFeature.IsSupported; }
		}

		public UCBPControlViewModel UCBPControl
		{
			get
			{
				return m_ucbpFeature;
			}
		}

		#endregion

		#region Frequency Short List Configuration

		/// <summary>
		/// True only for a Nomadic CPE mobility device with high-resolution hardware whose support
		/// object reports FrequencyShortListSupported.
		/// </summary>
		public bool IsFrequencyShortListSupported
		{
			get
			{
				if (m_device is ICpe && (m_device.Support as ISupportCpe).FrequencyShortListSupported
					&& m_device is IMobilityDevice &&
					BLConsts.MobilityTypes.Nomadic == (m_device as IMobilityDevice).MobilityTypeInCpe && (m_device.Product as IProduct).IsHighResolution)
					return true;
				return false;
			}
		}

		#endregion

		#region Scanning Threshold Configuration

		/// <summary>
		/// True only for a Nomadic CPE mobility device whose version supports the scanning
		/// threshold.
		/// </summary>
		public bool IsThresholdForScanningSupported
		{
			get
			{
				if (m_device is ICpe && m_device is IMobilityDevice &&
					(m_device.Support as ISupportCpe).ThresholdForScanningSupportedByVer &&
					BLConsts.MobilityTypes.Nomadic == (m_device as IMobilityDevice).MobilityTypeInCpe)
					return true;
				return false;
			}
		}


		#endregion


		#region ChangeChannelConfig

		public Action SendCloseOrder { get; set; }

		#endregion

		#region ATPC

		/// <summary>
		/// The Dfs mode is checked again on every read, so ATPC can become unsupported after
		/// construction.
		/// </summary>
		public bool IsAtpcSupported
		{
			get { return IsConfig && m_device is IBtsSector && (Model as IBts).Support.AtpcSupported && 
				((Model as IBtsSector).Atpc.Mode != WmuxDALIntefaces.AtpcModes.Dfs); }
		}

		public List<string> AtpcModes
		{
			get { return _atpcModes; }
		}

		public AtpcModes AtpcMode
		{
			get { return _atpcMode; }
			set
			{
				_atpcMode = value;
				NotifyOfPropertyChange(() => AtpcMode);
			}
		}

		public IList<IAtpcRate> AtpcRatesRss
		{
			get { return _atpcRatesRss; }
		}

		public int AtpcRate
		{
			get { return _atpcRate; }
			set
			{
				_atpcRate = value;
				NotifyOfPropertyChange(() => AtpcRate);
			}
		}

		#endregion

		#region Backwards Compatibility Mode

		public bool IsBackwardsCompatibilityModeEnabled
		{
			get { return _isBackwardsCompatibilityModeEnabled; }
			set
			{
				_isBackwardsCompatibilityModeEnabled = value;
				NotifyOfPropertyChange(() => IsBackwardsCompatibilityModeEnabled);
			}
		}

		public bool IsBackwardsCompatibilityModeSupported
		{
			get { return (m_device is IBtsSector) && m_device.Support.Gen4Supported; }
		}

		#endregion

		#region Wimax Configuration

		public WiMaxConfigViewModel WiMaxConfigViewModel
		{
			get { return _wiMaxConfig; }
			set
			{
				_wiMaxConfig = value;
				NotifyOfPropertyChange(() => WiMaxConfigViewModel);
			}
		}

		public bool IsWiMaxSupported
		{
			get { return IsConfig && m_device is IBts && (Model as IBts).RfpDSupported; }
		}
		
		/// <summary>
		/// True only for a bandwidth of 5 or 10 with HSS in Gated or Continuous state and sync
		/// protocol Rfpd. For example, a bandwidth of 20 gives false whatever the HSS state.
		/// </summary>
		public bool IsWiMaxConfigEnabled
		{
			get
			{
				if ((m_channelBandwidth == 5 || m_channelBandwidth == 10) && 
					((SharedDataHelper as BtsPageDataHelper).HssOperationState == GlobalConsts.eHSSOperatingStates.Gated ||
					(SharedDataHelper as BtsPageDataHelper).HssOperationState == GlobalConsts.eHSSOperatingStates.Continuous))
				{
					return (SharedDataHelper as BtsPageDataHelper).SyncProtocol == GlobalConsts.HssSyncProtocols.Rfpd;
				}
				return false;
			}
		}

		#endregion

		#region Backwards Compatibility Range

		public BeRatioViewModel BeRatio
		{
			get { return _beRatio; }
		}

		/// <summary>
		/// Needs config mode and a Gen4-capable IBtsSector that is not operating as Ptp; BeRatio is
		/// used only when this is true.
		/// </summary>
		public bool IsResourceAllocationRequired
		{
			get
			{
				if (!IsConfig || !(m_device is IBtsSector) ||
					!(m_device as IBtsSector).Support.Gen4Supported ||
					(m_device as IBtsSector).HbsType == HbsOperationType.Ptp)
				{
					return false;
				}

				return true;
			}
		}
		#endregion

		#region LinkQualityDetection
		public LinkQualityDetectionHbsConfigViewModel LinkQualityDetection
		{
			get { return _linkQualityDetection; }
		}

		/// <summary>
		/// Both the support flag and the device's LinkQualityDetection object must report support.
		/// </summary>
		public bool IsLinkQualityDetectionSupported
		{
			get
			{
				if (!IsConfig || !(m_device is IBtsSector) || !((m_device as IBtsSector).Support.LinkQualityDetectionSupported) 
					|| !(m_device as IBtsSector).LinkQualityDetection.IsSupported)					
				{
					return false;
				}
				return true;
			}
		}
		#endregion

		#endregion

	}
}
