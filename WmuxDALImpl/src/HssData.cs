/*
 * Holds the configuration and live status of an HSS unit as a bindable model, and derives alerts
 * from them. Settable properties store a value and raise a change notification. The live status
 * sits in a HssMonitorData instance that UpdateHssMonitorData refreshes. GetAlerts combines the
 * monitor's current operating state, a caller-given desired state and the pulse conditions from
 * CheckForConditions into string keys. It looks those keys up in a static alert table that
 * InitAlertsTable builds on first use and that all instances share. Clone copies the settings and
 * a clone of the monitor data into a new instance.
 */
using System;
using LogoFX.Data;
using System.Runtime.Serialization;
using System.Collections.Generic;
using System.Linq.Expressions;
using WmuxDALIntefaces;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALCommon;
using System.Collections.ObjectModel;

namespace WmuxDALImpl
{
	/// <summary>
	/// HSS data.
	/// </summary>
    [DataContract]
    public class HssData : Model, IHssData
    {
	    /// <summary>
	    /// Only fields marked DataMember are written by the data contract serializer: desired
	    /// operating state, desired and supported sync protocols, domain id, VLAN id and VLAN
	    /// priority. Pulse type, inter-synch mode, monitor data, counts and transmission phase are
	    /// not serialized.
	    /// </summary>
	    [DataMember]
	    private eHSSOperatingStates _desiredOperatingState;
	    private eHSSExtPulseTypes _extPulseType;

        /// <summary>
        /// Created in the constructor, and replaced only by Clone's initializer on the new copy.
        /// HssMonitorData therefore always exposes the same object that UpdateHssMonitorData writes
        /// into.
        /// </summary>
        private HssMonitorData _monitorData;

		//static table of alerts
		private static Dictionary<string, Alert> _alertsTable;

        private eInterSynchMode _interSynchMode;

        [DataMember]
        private HssSyncProtocols _desiredSyncProto;
        [DataMember]
        private string _hssDomainId;
        [DataMember]
        private int _hssVlanId;
        [DataMember]
        private int _hssVlanPriority;
        [DataMember]
        private HssSyncProtocols _supportedSyncProto;

        private int _numberOfAssociatedHscs;
        private int _numberOfDiscoveredOdus;

        private eTxPhase _transmissionPhase;

        /// <summary>
        /// Separator between key parts. InitAlertsTable and GetAlerts must build keys with the same
        /// separator, or no lookup will match.
        /// </summary>
        protected const string HSS_KEY_DELIMETER = "_";

        public HssData()
        {
            _monitorData = new HssMonitorData();
            // Both collections start empty here and have public setters, so callers may replace
            // them outright.
            EthernetHSCes = new ObservableCollection<IEthernetHsc>();
            HssDiscoveryData = new HssDiscoveryList();
        }

        #region IHssData properties

        public eHSSOperatingStates DesiredOperatingState
        {
            get { return _desiredOperatingState; }
            set
            {
                _desiredOperatingState = value; 
                OnPropertyChanged(() => DesiredOperatingState);
            }
        }

        public eHSSExtPulseTypes ExternalPulseType
        {
            get { return _extPulseType; }

            internal set
            {
                _extPulseType = value;
                OnPropertyChanged(() => ExternalPulseType);
            }
        }

        public eInterSynchMode InterSynchMode
        {
            get { return _interSynchMode; }

            set
            {
                _interSynchMode = value;
                OnPropertyChanged(() => InterSynchMode);
            }
        }

        /// <summary>
        /// Exposes the monitor object itself rather than a copy, so holders see later updates made
        /// through UpdateHssMonitorData.
        /// </summary>
        public IHssMonitorData HssMonitorData
        {
            get { return _monitorData; }
        }

        public eTxPhase TransmissionPhase
        {
            get { return _transmissionPhase; }
            set
            {
                _transmissionPhase = value;
                OnPropertyChanged(() => TransmissionPhase);
            }
        }

        /// <summary>
        /// Plain auto-property: unlike its neighbours, it raises no change notification.
        /// </summary>
        public bool HssTcModeEnabled { get; set; }

		

        /// <summary>
        /// Writes the device snapshot into the existing monitor object. GetAlerts reads its
        /// operating state and pulse status from there, so alerts reflect the last update.
        /// </summary>
        internal void UpdateHssMonitorData(SHssMonitorData data)
        {
            _monitorData.UpdateHssMonitorData(data);
        }

        #endregion


		//bind the active operating state with the desired operating state
		//return List of alerts
		public List<IAlert> GetAlerts(eHSSOperatingStates desiredOperState)
		{
            // Builds the static table once on first use; every instance shares it afterwards.
            if (_alertsTable == null)
            {
                InitAlertsTable();
            }
			try
			{
				string sKey = string.Empty;
				eHSSOperatingStates actOpState = eHSSOperatingStates.Unknown;
				eHSSAlertsAdditionalConditions additionalCond = eHSSAlertsAdditionalConditions.NONE;
				var retCondArr = new List<eHSSAlertsAdditionalConditions>();

				var retVal = new List<IAlert>();

				// The first key part is the monitored current state, not the DesiredOperatingState
				// property; the desired part comes from the parameter.
				actOpState = this._monitorData.CurrentOperatingState;
				retCondArr = CheckForConditions();

				// CheckForConditions ends its list with NONE, so each call tries the
				// condition-specific key first and then the plain two-state key, and both can
				// match. Example: current STANDALONE, desired ACQUISITION, pulses lost. This gives
				// HSS_OPERATING_STATE_STANDALONE_HSS_OPERATING_STATE_ACQUISITION_ALRT_HSS_EXTERNAL_PULSE_NOT_DETECTED
				// (possible holdover) and
				// HSS_OPERATING_STATE_STANDALONE_HSS_OPERATING_STATE_ACQUISITION (sync achieved),
				// so two alerts return.
				if ((retCondArr != null) && (retCondArr.Count > 0))
				{
					for (int i = 0; i <= retCondArr.Count - 1; i++)
					{
						additionalCond = retCondArr[i];

						// Concatenating an enum uses its ToString text, which is the member name
						// for a defined value.
						sKey = actOpState + HSS_KEY_DELIMETER + desiredOperState;
						if (additionalCond != eHSSAlertsAdditionalConditions.NONE)
						{    //add the additional condition to the key
							sKey += HSS_KEY_DELIMETER + additionalCond;
						}
						// A key with no entry adds nothing, so an unlisted state pair yields an
						// empty list rather than an error.
						if (_alertsTable.ContainsKey(sKey))
						{
							// Entries with a null or empty AlertStr are skipped. The same Alert
							// object is stored under several keys, so callers receive shared
							// instances, not copies.
							if ((_alertsTable[sKey] != null) && (!string.IsNullOrEmpty(_alertsTable[sKey].AlertStr)))
							{
								retVal.Add(_alertsTable[sKey]);
							}
						}
					}
				}
				// Also an empty list when CheckForConditions caught an error and returned null.
				return retVal;
			}
			catch (Exception e)
			{
				ErrorLogger.addToLog(e.StackTrace, e.Message);
				// Null here means an exception was logged, which callers must tell apart from an
				// empty list meaning no alerts.
				return null;
			}
		}

        #region IHssData inherits implementation
        public HssSyncProtocols DesiredSyncProto
        {
            get { return _desiredSyncProto; }
            set
            {
                _desiredSyncProto = value;
                NotifyOfPropertyChange(()=>DesiredSyncProto);
            }
        }

        public HssSyncProtocols SupportedSyncProto
        {
            get { return _supportedSyncProto; }
            set
            {
                _supportedSyncProto = value;
                NotifyOfPropertyChange(() => SupportedSyncProto);
            }
        }

        public bool IsHssEthSupportedHw
        {
            get
            {
                return SupportedSyncProto == HssSyncProtocols.HSS_SYNC_PROTO_ETHERNET_POWERED ||
                    SupportedSyncProto == HssSyncProtocols.HSS_SYNC_PROTO_ETHERNET_EXTERNAL_POWER ||
                    SupportedSyncProto == HssSyncProtocols.HSS_SYNC_PROTO_ETHERNET_BOTH;
            }
        }

        public string HssDomainId
        {
            get { return _hssDomainId; }
            set
            {
                _hssDomainId = value;
                NotifyOfPropertyChange(()=>HssDomainId);
            }
        }

        public int HssVlanId
        {
            get { return _hssVlanId; }
            set
            {
                _hssVlanId = value;
                NotifyOfPropertyChange(()=>HssVlanId);
            }
        }

        public int HssVlanPriority
        {
            get { return _hssVlanPriority; }
            set
            {
                _hssVlanPriority = value;
                NotifyOfPropertyChange(()=>HssVlanPriority);
            }
        }
        #endregion

        public ObservableCollection<IEthernetHsc> EthernetHSCes
        {
            get;
            set;
        }

        public ITableDataList<IHssDiscoveryItem> HssDiscoveryData
        {
            get;
            set;
        }

        public int NumberOfAssociatedHscs
        {
            get { return _numberOfAssociatedHscs; }
            set
            {
                _numberOfAssociatedHscs = value;
                NotifyOfPropertyChange(() => NumberOfAssociatedHscs);
            }
        }

        public int NumberOfDiscoveredOdus
        {
            get { return _numberOfDiscoveredOdus; }
            set
            {
                _numberOfDiscoveredOdus = value;
                NotifyOfPropertyChange(() => NumberOfDiscoveredOdus);
            }
        }

		

		//------------------------------------------------------------------
		// DESC:	initialize the alerts NODES table
		// PARAM:	None
		// RET:		None
		//------------------------------------------------------------------
		private void InitAlertsTable()
		{
			try
			{
				string sTableKey = null;
				// Keys must stay unique, since Dictionary.Add throws on a duplicate and the catch
				// below ends the build at that point.
				_alertsTable = new Dictionary<string, Alert>();
				//--Add alerts to table--
				//key format = actual operating state + delimiter '_' + desired operating state
				//(+ delimiter '_' + additional condition)
				

				Alert Sync = null;

				//Sync alert achieved when current state is Standalone and the desired state is
				//Sync/CommonSync/Acquisition.
				Sync = new Alert(eAlertIds.ALRT_HSS_SYNC_ACHIEVED, MultipleAlertsManager.NodesTable[eNodeNames.NODE_HSS], 2, "");

				// Plain two-state keys. They match the NONE condition that CheckForConditions
				// always appends, so sync achieved is reported whatever the pulse status.
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_ACQUISITION;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_COMMON_SYNC;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_SYNC;
				_alertsTable.Add(sTableKey, Sync);


				//Sync alert (lost) achieved when current state is Sync/CommonSync/Acquisition, the desired
				//state is Standalone and the external sync is lost.
				Sync = new Alert(eAlertIds.ALRT_HSS_SYNC_LOST, MultipleAlertsManager.NodesTable[eNodeNames.NODE_HSS], 3, "");

				// Three-part keys that match only when the monitor's pulse status is
				// HSS_EXTERNAL_SYNC_LOST.
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_SYNC + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_SYNC_LOST;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_COMMON_SYNC + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_SYNC_LOST;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_ACQUISITION + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_SYNC_LOST;
				_alertsTable.Add(sTableKey, Sync);


				//Sync alert (holdover) achieved when current state is Sync/Standalone, the desired state is
				//Acquisition/CommonSync and external pulses are not detected.
				Sync = new Alert(eAlertIds.ALRT_HSS_POSSIBLE_HOLDOVER, MultipleAlertsManager.NodesTable[eNodeNames.NODE_HSS], 1, "");

				// These match when the pulse status is HSS_LOST_EXTERNAL_PULSES or
				// HSS_LOST_BOTH_PULSES, which CheckForConditions maps to
				// EXTERNAL_PULSE_NOT_DETECTED.
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_SYNC + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_ACQUISITION + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_NOT_DETECTED;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_SYNC + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_COMMON_SYNC + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_NOT_DETECTED;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_ACQUISITION + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_NOT_DETECTED;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_COMMON_SYNC + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_NOT_DETECTED;
				_alertsTable.Add(sTableKey, Sync);

				//Sync alert (holdover) achieved when current state is Sync/Standalone/Acquisition, the desired
				//state is CommonSync and external pulses are detected.
				Sync = new Alert(eAlertIds.ALRT_HSS_CONFIRMED_HOLDOVER, MultipleAlertsManager.NodesTable[eNodeNames.NODE_HSS], 1, "");

				// These match when the pulse status is HSS_INITIAL_EXT_PULSE_STATUS or
				// HSS_EXTERNAL_PULSES_EXIST. So SYNC or STANDALONE heading to COMMON_SYNC yields
				// confirmed holdover with pulses and possible holdover without them.
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_SYNC + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_COMMON_SYNC + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_DETECTED;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_STANDALONE + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_COMMON_SYNC + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_DETECTED;
				_alertsTable.Add(sTableKey, Sync);
				sTableKey = eHSSOperatingStates.HSS_OPERATING_STATE_ACQUISITION + HSS_KEY_DELIMETER + eHSSOperatingStates.HSS_OPERATING_STATE_COMMON_SYNC + HSS_KEY_DELIMETER + eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_DETECTED;
				_alertsTable.Add(sTableKey, Sync);
			}
			catch (Exception e)
			{
				ErrorLogger.addToLog(e.StackTrace, e.Message);
			}
		}

		//------------------------------------------------------------------
		// DESC:	test what condition exists in the object, return the 
		//			conditions enum list.
		// PARAM:	None
		// RET:		The conditions
		//------------------------------------------------------------------
		private List<eHSSAlertsAdditionalConditions> CheckForConditions()
		{
			try
			{
				eHSSAlertsAdditionalConditions retVal = eHSSAlertsAdditionalConditions.NONE;
				var retArr = new List<eHSSAlertsAdditionalConditions>();

				// At most one status-specific condition is added. A status not listed here adds
				// none, leaving only NONE.
				switch (_monitorData.ExternalPulsesDetectionStatus)
				{
					case eHSSExtPulsesDetectionStatus.HSS_LOST_EXTERNAL_PULSES:
					case eHSSExtPulsesDetectionStatus.HSS_LOST_BOTH_PULSES:
						retVal = eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_NOT_DETECTED;
						retArr.Add(retVal);
						break;

					case eHSSExtPulsesDetectionStatus.HSS_INITIAL_EXT_PULSE_STATUS:
					case eHSSExtPulsesDetectionStatus.HSS_EXTERNAL_PULSES_EXIST:
						retVal = eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_PULSE_DETECTED;
						retArr.Add(retVal);
						break;

					case eHSSExtPulsesDetectionStatus.HSS_EXTERNAL_SYNC_LOST:
						retVal = eHSSAlertsAdditionalConditions.ALRT_HSS_EXTERNAL_SYNC_LOST;
						retArr.Add(retVal);
						break;
				}
				//add the none condition
				retVal = eHSSAlertsAdditionalConditions.NONE;
				// NONE is appended last on every successful path, so the list holds one or two
				// items and GetAlerts always tries the plain two-state key.
				retArr.Add(retVal);
				return retArr;
			}
			catch (Exception e)
			{
				ErrorLogger.addToLog(e.StackTrace, e.Message);
				// GetAlerts treats this null as no conditions and returns an empty list.
				return null;
			}
		}

        #region IClonable<IHssData> Members

        /// <summary>
        /// Most values are written straight into fields, so the copy raises no change notifications
        /// for them, while SupportedSyncProto and HssTcModeEnabled go through setters.
        /// EthernetHSCes, HssDiscoveryData and the two counts are not copied, so the copy keeps the
        /// constructor's empty collections and zero counts.
        /// </summary>
        public IHssData Clone()
        {
            return new HssData()
            {
                _desiredOperatingState = this.DesiredOperatingState,
                _extPulseType = this.ExternalPulseType, 
                _interSynchMode = this.InterSynchMode,
                _monitorData = (HssMonitorData)((IClonable<IHssMonitorData>)this.HssMonitorData).Clone(),
                _desiredSyncProto = this.DesiredSyncProto,
                SupportedSyncProto = this.SupportedSyncProto,
                _hssDomainId = this.HssDomainId,
                _hssVlanId = this.HssVlanId,
                _hssVlanPriority = this.HssVlanPriority,
                _transmissionPhase = this.TransmissionPhase,
                HssTcModeEnabled = this.HssTcModeEnabled
            };
        }

        #endregion
    }
}
