/*
 * Coordinates a point-to-point link of exactly one BTS and one CPE that share a single CBLService,
 * and chooses which of the two is local from the generic type argument. Data-update events and
 * state-machine transitions from both devices flow into handlers. These handlers parse compressed
 * SNMP monitor results, copy link and configuration data from the BTS object into the CPE object,
 * and raise monitor-updated events. A local link-down or general failure runs the disconnection
 * path, which marks the layer disconnected and then either logs off or records a trap. Band,
 * reset, perf-monitor and software-update operations act on both devices when both are accessible
 * and on the local device alone otherwise. Subscriptions made in AddEvents are undone in
 * RemoveEvents, which Dispose calls before logging off both devices.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALImpl.Classes.Helpers;
using WmuxDALImpl.Helpers;
using WmuxDALImpl.SiteSurveyor;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Services;
using WmuxDALIntefaces.SiteSurveyor;
using ZalmeRio;

namespace WmuxDALImpl
{
    public class PointToPointDataLayer<T> : CDataLayerBase, IPtpDataLayer
        where T : class, ILocalDevice
    {
        #region private consts

        /// <summary>
        /// Passed to the PerformSitesurveyActivation callback when the CPE cannot be reached, in
        /// place of running the activation.
        /// </summary>
        private const string HSU_IS_NOT_ACCESSABLE = "HSU is not accessible";
        /// <summary>
        /// Value written to the CPE's ReAlignmentOnStartup attribute by ChangeBand before a sector
        /// band change.
        /// </summary>
        private const int DISABLE_REALIGNMENT_ON_STARTUP = 1;
        #endregion

        #region class members

        readonly BtsPointToPoint _bts;
        readonly CpePointToPoint _cpe;

        IChangeBandOperationService _changeBandOperationService;

        BtsSnmpParseHelper _btsParseHelper;

        /// <summary>
        /// Kept in a field so that RemoveEvents unsubscribes the same delegate instance that
        /// AddEvents subscribed to the local state machine.
        /// </summary>
        WmuxCommonCS.TransitionCompletedEventHandler _localDeviceTransitionComplited;
        #endregion

        public bool LinkStateIsRegisteredOrRegPassive
        {
            get
            {
                // NotSynced counts here as well, so config updates and fix-device collection also
                // run while the CPE is registered but not synced.
                return _cpe.LinkState == BLConsts.eCpeStates.Registered ||
                    _cpe.LinkState == BLConsts.eCpeStates.RegisteredAndPassive  ||
                    _cpe.LinkState == BLConsts.eCpeStates.NotSynced; // Registered but not synced
            }
        }

        BtsSnmpParseHelper _BtsParseHelper
        {
            get
            {
                // Created on first use from the BTS Support and Results objects as they are at
                // that moment, and reused afterwards.
                return _btsParseHelper ?? (_btsParseHelper = new BtsSnmpParseHelper(_bts.Support, _bts.Results));
            }
        }

        public PointToPointDataLayer(ICommunicationAdapter snmpAdapter) : base()
        {
            m_updatesManager = new WebUpdatesPtp();
            AfterResetActions = new List<Action>();

            m_service = new CBLService(snmpAdapter);

            _bts = new BtsPointToPoint(m_service);
            _monitorFileHelper = new LinkMonitorPtPFileHelper(_bts); 
            
            // Types are compared by simple name only, so any T whose name is IBtsPtp makes the BTS
            // local; every other T makes the CPE local.
            if(typeof(T).Name.Equals(typeof(IBtsPtp).Name))
            {
                // The second CpePointToPoint argument differs by role: "-1" when the CPE is remote
                // behind the local BTS, "0" when the CPE is the local device.
                _cpe = new CpePointToPoint(m_service, "-1");
                _localDevice = _bts;
                _remoteDevice = _cpe;
                _localDeviceTransitionComplited = BtsStateMachineTransitionCompleted;
            }
            else
            {
                _cpe = new CpePointToPoint(m_service, "0");
                _localDevice = _cpe;
                _remoteDevice = _bts;
                _localDeviceTransitionComplited = CpeStateMachineTransitionCompleted;
            }
            // Must run after _remoteDevice is assigned above, because RemoteDevice reads that
            // field.
            RemoteDevice.SetRemoteCommunity();
        }

        protected override void AddEvents()
        {
            base.AddEvents();
            // One communicator instance is registered on both devices, so the BTS and the CPE
            // share it.
            var deviceCommunicotor = new PointToPointDeviceCommunicotor();
            _cpe.RegisterCommunicator(deviceCommunicotor);
            _bts.RegisterCommunicator(deviceCommunicotor);

            _bts.BtsDataUpdated += OnBtsDataUpdatedHandler;
            _cpe.CpeDataUpdated += OnCpeDataUpdatedHandler;
            RemoteDevice.StateMachine.TransitionCompleted += RemoteDeviceStateMachineTransitionCompleted;
            
            // Reselects the local handler from the runtime type of LocalDevice, so the delegate
            // that is subscribed always matches the local role.
            _localDeviceTransitionComplited = LocalDevice is IBtsPtp
                                                  ? (WmuxCommonCS.TransitionCompletedEventHandler) BtsStateMachineTransitionCompleted
                                                  : CpeStateMachineTransitionCompleted;
            
            LocalDevice.StateMachine.TransitionCompleted += _localDeviceTransitionComplited;
        }

        protected override void RemoveEvents()
        {
            base.RemoveEvents();
            _bts.BtsDataUpdated -= OnBtsDataUpdatedHandler;
            _cpe.CpeDataUpdated -= OnCpeDataUpdatedHandler;
            LocalDevice.StateMachine.TransitionCompleted -= _localDeviceTransitionComplited;
            RemoteDevice.StateMachine.TransitionCompleted -= RemoteDeviceStateMachineTransitionCompleted;
        }

        void BtsStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // Only LinkDown matters on a local BTS; every other event ID is ignored.
            var eventId = (BtsEventID) e.EventID;
            switch (eventId)
            {
                case BtsEventID.LinkDown:
                    DisconnectionDetected();
                    break;
            }
        }

        private void CpeStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // On a local CPE, only GeneralFailure is treated as a disconnection.
            switch ((CpeDirectEventID) e.EventID)
            {
                case CpeDirectEventID.GeneralFailure:
                    DisconnectionDetected();
                    break;
            }
        }

        private void RemoteDeviceStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // ConnectionUp only resets the CPE counter, while ConnectionDown also clears the BTS
            // monitor data so stale link values are not shown.
            switch ((CpeRemoteEventID)e.EventID)
            {
                case CpeRemoteEventID.ConnectionUp:
                    _bts.ResetCpeCounter();
                    break;
                case CpeRemoteEventID.ConnectionDown:
                    _bts.ResetCpeCounter();
                    _bts.ClearMonitorData();
                    break;
            }
        }

        void DisconnectionDetected()
        {
            // Cleared first so that OnBtsDataUpdatedHandler drops any BTS updates that arrive
            // during the log-off below.
            IsConnected = false;
            RemoteDevice.UpdateRemoteStateOnConnectionOff();
            // LogOff
            try
            {
                if (IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive)
                {
                    // Log-off runs on the UI thread when RADIUS authentication is active;
                    // otherwise an unreachable-device trap is queued instead.
                    Dispatch.BeginOnUiThread(() =>
                        {
                            IoC.Get<IServiceLocator>()
                               .ServiceFactory<IAppAdministrationService>()
                               .LogOff(null);
                        });
                }
                else
                {
                    IoC.Get<IDataAccess>()
                       .MpTrapCatcherManager.AddInternalTrapToList(GlobalConsts.WmuxDeviceUnreachable,
                                                                   GlobalConsts.eTrapType.SystemSetupTrap);
                }

                if (_siteSurveyor != null)
                    _siteSurveyor.CloseDueToDisconnection();
            }
            catch (Exception e)
            {
                // Any failure in the log-off, trap or site-survey steps is only logged, so the
                // Disconnected event below is still raised.
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }

            InvokeOnDisconnected(new EventArgs());
        }

        void OnCpeDataUpdatedHandler(GlobalConsts.eQueryStages stage, Dictionary<string, SNMPVariable> results)
        {
            // Only the compressed-monitor stage feeds the BTS over-the-air data and raises the
            // monitor event.
            if (stage == GlobalConsts.eQueryStages.HbsGettingCompressedMonitor)
            {
                CpeMonitorDataUpdated(results);
                // hsu switched to TU
                RaiseMonitorUpdatedEvent();
            }
            // Runs for every stage, not only the monitor stage.
            _cpe.InitResourceObjForRemoteCpe(null);
        }

        void OnBtsDataUpdatedHandler(object sender, BtsDataUpdatedEventArgs e)
        {
            // Updates that arrive after a disconnection, or before Init sets IsConnected, are
            // dropped.
            if(!IsConnected)
                return;
            //both bts and hsu updated QueryStage
            switch (e.QueryStage)
            {
                case GlobalConsts.eQueryStages.HbsGettingCompressedMonitor: // bts switched to TU
                    BtsMonitorDataUpdated(e);
                    RaiseMonitorUpdatedEvent();
                    break;

                case GlobalConsts.eQueryStages.BtsGettingCpeStatusOpenLoop: // (MPBLQueryStatus.BtsGetSalvs)
                    BtsCpeConfigDataUpdated(e);
                    break;

                default:
                    // Every other query stage is forwarded to the CPE object, which parses the BTS
                    // results itself.
                    UpdateCpeData(e);
                    break;
            }
        }
        
        protected override ILocalDeviceMonitorData GenerateCpeDirectMonitorData()
        {
            // CurrentRatio is read through a cast of Bts to IBts whichever device is local.
            var monitorModel = new LocalDeviceMonitorData
                                {
                                    IsBtsLocal = LocalDevice is IBts,
                                    SectorId = LocalDevice.SectorId,
                                    LinkState = LocalDevice.Status,
                                    Frequency = LocalDevice.ChannelManager.Frequency.ToString(),
                                    ChannelBw = LocalDevice.ChannelManager.ChannelBW.ToString(),
                                    CurrentRatio = ((IBts)Bts).AsymmetricConfig.CurrentRatio,
                                    BandDescription = LocalDevice.BandDescription,
                                };
            monitorModel.LocalData.Location = LocalDevice.Location;
            monitorModel.RemoteData.Location = RemoteDevice.Location;
            if (LocalDevice.GeoInformation != null)
            {
                monitorModel.GpsState = LocalDevice.GeoInformation.GpsState;
                monitorModel.Latitude = LocalDevice.GeoInformation.DeviceLatitude;
                monitorModel.Longitude = LocalDevice.GeoInformation.DeviceLongitude;
                monitorModel.Altitude = LocalDevice.GeoInformation.DeviceAltitude;
            }
            // Throughput, RSS and Tx/Rx are filled only when connected; in any other state both
            // ends' data is cleared so no stale values show. The TxRx objects are cast with "as",
            // so a rate object without the extended interface arrives as null.
            if (monitorModel.LinkState == BLConsts.eBtsStates.Connected)
            {
                monitorModel.UpdateThroughput(Cpe.Throughput);
                monitorModel.UpdateRss(Cpe.RssData);
                monitorModel.UpdateTxRx(LocalDevice.TxRxRate as ITxRxRateExtended, RemoteDevice.TxRxRate as ITxRxRateExtended);
            }
            else
            {
                monitorModel.LocalData.Clear();
                monitorModel.RemoteData.Clear();
            }

            return monitorModel;
        }

        private void UpdateCpeData(BtsDataUpdatedEventArgs e)
        {
            // A stage with null results leaves the CPE data unchanged.
            if (e.Results != null)
                _cpe.UpdateDataFromBts(e.QueryStage, e.Results);
        }

        void BtsCpeConfigDataUpdated(BtsDataUpdatedEventArgs e)
        {
            CpeConfigData tempCpeConfigData;
            // Index 1 is used because a point-to-point sector has a single CPE, matching
            // GetRegisteredCpeIdFromName.
            var isUpdated = _BtsParseHelper.ParceCpeData(1, out tempCpeConfigData);
            UpdateRegisteredCpesList(tempCpeConfigData, isUpdated);
        }


        private void UpdateRegisteredCpesList(CpeConfigData data, bool isUpdated)
        {
            try
            {
                //if cpeReg is 1, set reg flag
                _bts.HasRegisteredHsu = data.DownTs > 0 ||
                                        data.ResourceType == (Int32) BLConsts.eResourceType.WLL_CPE_UNIT ||
                                        data.ResourceType == (Int32) BLConsts.eResourceType.TDM_CPE_UNIT;

                if(!isUpdated)
                {
                    // A failed or empty parse replaces the CPE configuration with one whose CpeId
                    // is 0, which CollectFixDevicesSettings treats as no CPE.
                    _cpe.UpdateConfigData(new CpeConfigData { CpeId = 0 }, _bts.Support);
                    return;
                }
                // Parsed data is applied only in the registered-like states or Down; in other
                // states the previous configuration is kept.
                if(LinkStateIsRegisteredOrRegPassive || _cpe.LinkState == BLConsts.eCpeStates.Down)
                    _cpe.UpdateConfigData(data, _bts.Support);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void CpeMonitorDataUpdated(Dictionary<string, SNMPVariable> results)
        {
            _bts.UpdateOverTheAirData(results, _cpe.LinkState);
        }

        private void BtsMonitorDataUpdated(BtsDataUpdatedEventArgs e)
        {
            var bandMismatchDetectedInBts = false;

            // Links are numbered from 1, and each link's attribute key is the compressed-monitor
            // attribute name with the index appended, e.g. index 2 gives the name followed by "2".
            for (var index = 1; index <= e.NumberOfLinks; index++)
            {
                var linksCompData = new LinksCompData { IsValid = false, BtsAntennaType = _bts.Antenna.AntennaType};
                var parseLinkCompressed = false;
                if (_bts.Results.ContainsKey(MibAttributes.LinksMonitorComp + index)) 
				{
					// At least 36 bytes are needed before parsing is attempted; a shorter or
					// missing value only logs a warning.
					if (_bts.Results[MibAttributes.LinksMonitorComp + index].ValueBytes != null && 
						_bts.Results[MibAttributes.LinksMonitorComp + index].ValueBytes.Length >= 36)
					{
						parseLinkCompressed = _BtsParseHelper.ParseLinkMonitorData(index, ref linksCompData);
					}
					else
					{
						ErrorLogger.addToLog("Wrong compressed monitor data",
							"UpdateLinkMonitorValues, index " + index,
							LogLevel.Warning);
					}
                }
                // The first link that fails to parse ends the whole update, so links after it are
                // not processed in this call.
                if (!linksCompData.IsValid || !parseLinkCompressed)
                {
                    GlobalMethods.Log("wrong compressed monitor data values", false);
                    return;
                }
                
                // The mismatch flag is an out value and is overwritten for each link, so each CPE
                // update receives the value for its own link.
                _BtsParseHelper.ParseLinkCompData(index, linksCompData, out bandMismatchDetectedInBts);

                _cpe.UpdateMonitorDataFromBts(linksCompData, bandMismatchDetectedInBts);  // updating diversity values for cpe

                // The key exists here, because parseLinkCompressed can only be true when it was
                // found. Only a record longer than 75 bytes also updates the BTS local monitor
                // data.
                if(_bts.Results[MibAttributes.LinksMonitorComp + index].ValueBytes.Length > 75)
                {
                    _bts.UpdateLocalMonitorFromLinkData(linksCompData);
                }
            }
        }

        public override IDiagnosticManager DiagnosticMngr
        {
            get { return m_diagnosticManager ?? (m_diagnosticManager = new PointToPointDiagnosticManager()); }
        }

        public override void Init(ICommunicationAdapter snmpAdapter)
        {
            // Set before anything else so that BTS data events are accepted again from this point.
            IsConnected = true;

            if (!m_service.IsRunning)
            {
                m_service.StartWork();
            }
            
            LocalDevice.Init();

            //execute actions that new principetly after update
            if (AfterResetActions.Count > 0)
            {
                // Each queued action runs on its own new thread and is not awaited, so Init
                // continues while they run. The list is cleared so the actions run only once.
                AfterResetActions.ForEach(delegate(Action action)
                                              {
                                                  var t = new Thread(action.Invoke);
                                                  t.Start();
                                              });
                AfterResetActions.Clear();
            }
            // The base Init runs last, after the service and local device are ready.
            base.Init(snmpAdapter);
        }

        protected override string GetMonitorRow(bool fromDiagnostic, string delimiter="\t")
        {
            var monitorRow = new System.Text.StringBuilder();
            _monitorFileHelper.GetDataRow(_cpe, monitorRow, delimiter);
            if (fromDiagnostic)
            {
                // Diagnostic rows get a trailing newline so that successive rows can be appended
                // directly.
                monitorRow.Append(Environment.NewLine);
            }
            
            return monitorRow.ToString();
        }

        protected override string GetMonitorFileHeader(string delimiter="\t")
        {
            return _monitorFileHelper.GetHeaderRow(delimiter);
        }

        protected override void GetUpdatesData(ResultCallback<IUIResponse> callback)
        {
            // The version query always goes to the local device; the trailing 0 is passed through
            // unchanged.
            LocalDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetDeviceVersion, callback, 0);
        }
        
        protected override List<IDevice> GetDevices()
        {
            return new List<IDevice> {Bts, Cpe};
        }

        public override IProgressReporter ChangeBandProgressReporter
        {
            // Exposes the lazily created band service as the progress reporter, so progress and
            // operations share one instance.
            get { return ChangeBandOperationService; }
        }

        public IChangeBandOperationService ChangeBandOperationService
        {
            get
            {
                return _changeBandOperationService ??
                       (_changeBandOperationService = new AdvancedChangeBandOperationService());
            }
        }

        public override string GetTrapLocation(string ipAddress, string ipv6Address)
        {
            var location = string.Empty;
            // Returns an empty string when the BTS or its IP parameters are missing, and also when
            // neither device matches.
            if (_bts == null || _bts.IpParams == null)
            {
                return location;
            }
            if ((!string.IsNullOrEmpty(_bts.IpParams.IPAddress) && _bts.IpParams.IPAddress.Equals(ipAddress)) ||
                (!string.IsNullOrEmpty(_bts.IpParams.IPv6Address) && _bts.IpParams.IPv6Address.Equals(ipv6Address)))
            {
                location = _bts.Location;
            }
            
            // The CPE is checked after the BTS, so when both match the CPE location wins.
            if (_cpe.IpParams == null || _cpe.IpParams == null)
            {
                return location;
            }
            if ((!string.IsNullOrEmpty(_cpe.IpParams.IPAddress) && _cpe.IpParams.IPAddress.Equals(ipAddress)) ||
                (!string.IsNullOrEmpty(_cpe.IpParams.IPv6Address) && _cpe.IpParams.IPv6Address.Equals(ipv6Address)))
            {
                location = _cpe.Location;
            }
            return location;
        }
       
        public override void Dispose()
        {
            // Events are removed first so no handler runs while the devices log off and the
            // monitor file helper is disposed.
            RemoveEvents();
            _bts.LogOff();
            _cpe.LogOff();
            _monitorFileHelper.Dispose();
            base.Dispose();
        }

        public override ISiteSurveyor SiteSurveyor
        {
            get
            {
                // Built once with both devices and the current local device; DisconnectionDetected
                // closes it when it exists.
                return _siteSurveyor ?? (_siteSurveyor = new SiteSurveyorElement
                                                             {
                                                                 LocalDevice = LocalDevice,
                                                                 HbsDevice = _bts,
                                                                 HsuDevice = _cpe
                                                             });
            }
        }

        public override IPerfMonitorManager GetPerfMonitorManager(IDevice device)
        {
            // The argument is only null-checked; the manager is chosen from accessibility. An
            // unreachable BTS gives a CPE-direct manager.
            if (device == null)
                return null;
            if (!Bts.IsAccessible)
                return new CpeDirectPerfMonitorManager(Cpe);

            // With the BTS reachable, the sector manager's remote is the CPE when accessible, or
            // else the BTS itself.
            var remoteDevice = Cpe.IsAccessible ? Cpe : Bts as IDevice;
            
            return new SectorPerfMonitorManager(Bts, remoteDevice);
        }

        public override List<string> GetDevicesForSWU()
        {
            // The local IP address is always included; the remote one is added only when the
            // remote device is accessible.
            var res = new List<string> {LocalDevice.IpParams.IPAddress};
            if(RemoteDevice.IsAccessible)
                res.Add(RemoteDevice.IpParams.IPAddress);
            return res;
        }

        public override void GetBands(Action<AsyncResponceEventArgs<IList<IBand>>> resultCallback)
        {
            var devices = new List<IDevice>();
            IDevice selectedDevice = null;

            // Captures the caller's synchronization context so the callback below is posted back
            // to it rather than run on the service thread.
            var currentContext = AsyncOperationManager.CreateOperation(null);

            // Sector bands are queried only when both devices answer; otherwise only the local
            // device's bands are returned.
            if (_bts.IsAccessible && _cpe.IsAccessible)
            {
                devices.Add(_bts);
                devices.Add(_cpe);
                ChangeBandOperationService.GetSectorBands(devices, bands => currentContext.Post(s => resultCallback.Invoke(bands), null));
            }
            else
            {
                selectedDevice = LocalDevice;
                ChangeBandOperationService.GetDeviceBands(selectedDevice, result => currentContext.Post(s => resultCallback.Invoke(result), null));
            }
        }

        public override void UpdateBand(IBand selectedBand, Action<bool> resultCallback)
        {
            // Both devices are always passed, whichever are accessible.
            var devices = new List<IDevice>{_bts, _cpe};
            var currentContext = AsyncOperationManager.CreateOperation(null);
            ChangeBandOperationService
                .UpdateBandConfiguration(devices, selectedBand, result => currentContext.Post(s => resultCallback.Invoke(result), null));
        }

        public override void ChangeBand(IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> resultCallback)
        {
            var devices = new List<IDevice>();
            IDevice device = null;
            var currentContext = AsyncOperationManager.CreateOperation(null);
            // Without the BTS, only the local device changes band; with the BTS, the change is
            // sector-wide, including the CPE when it is accessible.
            if (_bts.IsAccessible)
            {
                devices.Add(_bts);
                if (_cpe.IsAccessible)
                {
                    devices.Add(_cpe);
                    //if IRP enabled on CPE disable it
                    var channelManager = selectedBand.ChannelManager as IChannelManagerCommon;
                    if (channelManager != null)
                    {
                        channelManager.UpdateAcsState();
                        // Realignment on startup is turned off on the CPE only when ACS is
                        // enabled, realignment is on and the CPE supports auto realignment.
                        if (channelManager.IsAcsEnabled && _cpe.Antenna.IsReAlignmentOnStartupEnabled && _cpe.Support.AutoReAlignmentSupported)
                        {
                            _cpe.SetAttributeData(MibAttributes.ReAlignmentOnStartup, DISABLE_REALIGNMENT_ON_STARTUP);
                            _cpe.SetDataRequest(BLConsts.eMPBLInterrupts.MPBL_SET_MP_ALIGN);
                            // Blocks the calling thread for 1200 ms after the realignment request
                            // and before the band change starts.
                            Thread.Sleep(1200);
                        }
                    }
                }

                ChangeBandOperationService.ChangeSectorBand(devices, selectedBand, (result)=>
                    {
                        if (result.Error == null)
                            ResetDevice(new List<IDevice> {RemoteDevice, LocalDevice});
                        currentContext.Post(s => resultCallback.Invoke(result), null);
                    });
            }
            else
            {
               device = LocalDevice;
               ChangeBandOperationService.ChangeDeviceBand(device, selectedBand, result =>
               {
                   if (result.Error == null)
                       ResetDevice(new List<IDevice> { device });
                   // The single-device result is rewrapped so that only its Error is passed on,
                   // inside an empty ChangeBandDataHolder.
                   currentContext.Post(s => resultCallback.Invoke(new AsyncResponceEventArgs<IChangeBandResponse>
                                                                          (new ChangeBandDataHolder())
                                                                          {Error = result.Error}), null);
               }, true);
            }
        }

        public override void ResetAllDevices()
        {
            if (_bts.IsAccessible && _cpe.IsAccessible)
            {
                // Both devices are reset only when both are accessible, with the remote listed
                // before the local one.
                ResetDevice(new List<IDevice> { RemoteDevice, LocalDevice});
            }
            else
            {
                ResetDevice(new List<IDevice> { LocalDevice});
            }
        }

        public override IConfigurationUploadProvider ConfigurationUploadProvider
        {
            get { return new ConfigurationUploadProviderPtP(); }
        }

        public override IAntennaAlignmentElement AntAlignmnetElement
        {
            get
            {
                // Always built around the CPE, whichever device is local.
                return _alignmnetElement ??
                       (_alignmnetElement = new AntennaAlignment.AntennaAlignmentElement(_cpe));
            }
        }

        public override void ChangeTarget(string newIpAddress)
        {
            // The new target is applied to the local device only.
            if ((LocalDevice is IBtsPtp))
                _bts.ChangeTarget(newIpAddress);
            else
                _cpe.ChangeTarget(newIpAddress);
        }

        public override void CollectFixDevicesSettings(Action<IFixDevices> callback)
        {
            var fixDevicesSettings = new FixDevices();
            // Settings are collected only for a registered-like or Down CPE with a nonzero CpeId.
            // In any other case the callback receives the empty settings at once.
            if (LinkStateIsRegisteredOrRegPassive || Cpe.LinkState == BLConsts.eCpeStates.Down)
            {
                if (Cpe.CpeId != 0)
                {
                    var cpeList = new List<ICpe> {Cpe};
                    CollectFixDeviceSettings(fixDevicesSettings, cpeList, Bts, () => callback(fixDevicesSettings));
                    return;
                }
            }
            callback(fixDevicesSettings);
        }

        public void CheckSectorForBandMismatch()
        {
            ((GlobalDataBts)_bts.GlobalData).BandMismatchInSector = false;

            if (_cpe.IsAccessible && _cpe.WorkingMode == CpeWorkingModes.Connected)
            {
                var isBandMismatch = false;
                // The query runs only for an accessible, connected CPE, and the flag changes later
                // in the callback rather than before this method returns.
                _cpe.GetDataRequest(BLConsts.eMPBLInterrupts.BandMismatchStateQuery, ev =>
                    {
                        if (ev.Responce.DataObject is BandMismatchData)
                        {
                            var cpeBandMissmachData = ev.Responce.DataObject as BandMismatchData;

                            // A mismatch means the CPE's reported min or max frequency differs
                            // from the BTS channel manager's. A reply of another type leaves the
                            // flag false.
                            isBandMismatch = !ValidateMismatchData(cpeBandMissmachData);
                        }
                        if (isBandMismatch)
                            ((GlobalDataBts)_bts.GlobalData).BandMismatchInSector = isBandMismatch;
                    }, 0);
            }
        }

        public bool IsMultiHsuEnabled(out string message)
        {
            message = string.Empty;
            // A local CPE gives false with an empty message; the cases below set a message when
            // they refuse.
            if (Cpe.IsLocal)
                return false;
            if(Bts.IsCpeReplaceAllowed)
            {
                message = GlobalResource.SwitchToMultipleHsuModeNotEnabled;
                return false;
            }
            // IDLE_LINK and any state not listed below allow multi-HSU mode; the registered-like
            // and TDM states refuse it.
            switch (Cpe.LinkState)
            {
                case BLConsts.eCpeStates.IDLE_LINK:
                    return true;
                
                case BLConsts.eCpeStates.Registered:
                case BLConsts.eCpeStates.RegisteredAndPassive:
                case BLConsts.eCpeStates.Previously_Registered:
                case BLConsts.eCpeStates.TDM_NO_REGIS:
                case BLConsts.eCpeStates.TDM_RESET:
                case BLConsts.eCpeStates.NotSynced:
                    message = GlobalResource.SwitchToMultipleHsuModeNotEnabled;
                    return false;
                
                default:
                    return true;
            }
        }

        private bool ValidateMismatchData(BandMismatchData data)
        {
            return _bts.ChannelManager.MinFrequency.Equals(data.MinFreq) && 
                _bts.ChannelManager.MaxFrequency.Equals(data.MaxFreq);
        }

        #region Fta
        public override int GetRegisteredCpeIdFromName(string name)
        {
            // The name is ignored, because a point-to-point sector has only the one registered
            // CPE, with ID 1.
            return 1; // there is only one registered for PtP
        }

        public override string GetRegisteredCpeNameFromId(int cpeId)
        {
            // The ID is ignored and the single CPE's name is returned.
            return _cpe.Name;
        }

        public override List<string> GetHsusSyncEServiceNoSupport()
        {
            // Returns the CPE name only when its SyncE performance is over-proposed and not
            // available over the air; otherwise the list is empty.
            return ((IEthernetCpe)_cpe.Ethernet).SyncEPerformance == BLConsts.SyncSrvSyncEPerfStates.SyncEPerfOverProposedToOverTheAirNotAvailable
                ? new List<string> {_cpe.Name}
                : new List<string>();
        }

        public override List<string> GetHsus1588ServiceNoSupport()
        {
            return ((IEthernetCpe)_cpe.Ethernet).TcPerformance == BLConsts.SyncSrv1588TcPerfStates.OverProposed1588PerfNotAvailable
                ? new List<string> { _cpe.Name }
                : new List<string>();
        }

        public override string MatchFreqIdToBandDescription(int freqBandId, List<IBand> bandData, out string status)
        {
            status = string.Empty;
            var freqBandIdStr = freqBandId.ToString();
            // Bands match on the first four characters only, e.g. freqBandId 49001234 gives "4900"
            // and matches a FreqId starting "4900". Both strings must have at least four
            // characters, or Substring throws.
            var correctBand = bandData.FirstOrDefault(a => a.FreqId.Substring(0, 4).Equals(freqBandIdStr.Substring(0, 4)));

            if (correctBand != null)
            {
                // A supported band that is not the CPE's current band yields an empty description
                // with a change-band-required status.
                if (Cpe.CurrentBand.BandId == correctBand.BandId)
                    return correctBand.BandDescription;
                status = GlobalResource.FtaChangeBandRequired;
                return string.Empty;
            }
            status = GlobalResource.FtaNotSupportedBand;
            return string.Empty;
        }

        public override void PerformSitesurveyActivation(List<string> listofFtaDevices, Action<string> callBack)
        {
            if (!Cpe.IsAccessible)
            {
                callBack.Invoke(HSU_IS_NOT_ACCESSABLE);
                return;
            }

            // Only the first list entry is compared with the CPE serial number, so the list must
            // not be empty.
            if (!Cpe.Product.SerialNumber.Equals(listofFtaDevices[0]))
            {
                callBack.Invoke(INVALID_SERIAL_NUMBER);
                return;
            }

            var responceStr = string.Empty;
            Cpe.SetAttributeData(MibAttributes.SiteSurveyMode, (int)BLConsts.LinkConfigSiteSurvey.AntAlignment);
            // Success passes an empty string to the callback; an error passes the failure text
            // built with the local device's serial number. Either result is delivered on the UI
            // thread.
            Cpe.SetDataRequest(BLConsts.eMPBLInterrupts.CommitConfigData, resp =>
                {
                    if (resp.Error != null)
                        responceStr = String.Format(FAILED_TO_ENABLE_FTA, LocalDevice.Product.SerialNumber);
                    Dispatch.OnUiThread(() => callBack.Invoke(responceStr));
                });
        }
        #endregion
        
        #region IPtpDataLayer implementation

        /// <summary>
        /// BTS as an object
        /// </summary>
        public IBtsPtp Bts
        {
            get { return _bts; }
        }

        public ICpePtp Cpe
        {
            get { return _cpe; }
        }

        private readonly ILocalDevice _localDevice;
        public override ILocalDevice LocalDevice
        {
            get { return _localDevice; }
        }

        private readonly IRemoteDevice _remoteDevice;
        public IRemoteDevice RemoteDevice
        {
            get { return _remoteDevice; }
        }

        public override void SetRemoteRequest(string serviceCommandStr, string toString, ResultCallback<IUIResponse> callback)
        {
            // The command is set as a BTS attribute and sent with the BTS community, so the remote
            // request travels through the BTS.
            Bts.SetAttributeData(serviceCommandStr, toString);
            Bts.SetDataRequest(BLConsts.eMPBLInterrupts.GetRemoteData, callback, Bts.Community);
        }

        public override bool IsAutoReAlignmentSupported(IDevice device)
        {
            // The argument is not used. With both devices reachable, both must support auto
            // realignment.
            if (Bts.IsAccessible && Cpe.IsAccessible)
                return Bts.Support.AutoReAlignmentSupported && Cpe.Support.AutoReAlignmentSupported;
            // An unreachable BTS falls back to the CPE's support flag, whether or not the CPE is
            // reachable.
            if (!Bts.IsAccessible)
                return Cpe.Support.AutoReAlignmentSupported;
            // With only the BTS reachable, the BTS support flag decides.
            return !Cpe.IsAccessible && Bts.Support.AutoReAlignmentSupported;
        }

        public override List<IDevice> DevicesWithAutoRealignmentEnabled()
        {
            var deviceList = new List<IDevice>();
            // Only the CPE's startup realignment setting is checked; the BTS is never added.
            if (_cpe.Antenna.IsReAlignmentOnStartupEnabled) 
                deviceList.Add(_cpe);
            return deviceList;
        }

        #endregion
    }
}
