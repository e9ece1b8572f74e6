/*
 * Data layer for a single sync unit: the type argument decides whether an Isu or a Gsu is created,
 * and device lists, resets, monitor rows and trap lookups all work on that one device. The
 * constructor builds the update manager, the BL service over the given adapter, and the monitor
 * file helper. Init then starts the service and the device. Band, performance and local-device
 * features give empty, null or not-supported answers. Disconnection is learned from the device's
 * state machine, whose handler is attached in AddEvents and detached in RemoveEvents, which
 * Dispose calls.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using LogoFX.Async;
using System.Windows;
using Caliburn.Micro;
using WmuxDALIntefaces.Interfaces;
using WmuxDALImpl.Classes.Helpers;

namespace WmuxDALImpl.Classes.Managers
{
    public class SyncDataLayer<T> : CDataLayerBase, ISyncDataLayer  where T : class
    {
        private readonly SyncDevice _syncDevice;

        /// <summary>
        /// Init
        /// </summary>
        /// <param name="snmpAdapter"></param>
        public SyncDataLayer(ICommunicationAdapter snmpAdapter)
        {
            m_updatesManager = new WebUpdatesSync();
            AfterResetActions = new List<Action>();
            m_service = new CBLService(snmpAdapter);
            _monitorFileHelper = new SyncMonitorFileHelper();

            // Only the simple type names are compared, so T must be named like IInternetSyncDevice
            // or IGeoposiotionSyncDevice. Any other T leaves _syncDevice null.
            if (typeof(T).Name.Equals(typeof(IInternetSyncDevice).Name))
            {
                _syncDevice = new Isu(m_service);
            }
            else if (typeof(T).Name.Equals(typeof(IGeoposiotionSyncDevice).Name))
            {
                _syncDevice = new Gsu(m_service);
            }
        }

        /// <summary>
        /// Reacts only to E_NO_CONNECTION: it marks the layer disconnected, records an internal
        /// unreachable trap, and raises the disconnected event. All other transitions are ignored.
        /// </summary>
        private void SyncStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            SyncEventID id = (SyncEventID)e.EventID;

            if (id == SyncEventID.E_NO_CONNECTION)
            {
                IsConnected = false;
                // If reaching the trap catcher fails, the error is logged and swallowed, so the
                // disconnected event below is still raised.
                try
                {
                    IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(GlobalConsts.WmuxDeviceUnreachable,
                        GlobalConsts.eTrapType.Unreachable);
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }

                InvokeOnDisconnected(new EventArgs());
            }
        }

        public void AddUpdatesToScheduler()
        {
            if (m_service != null)
            {
                // Fetches the update schedule once right away, then registers CheckForUpdates with
                // the scheduler at an interval of 3,600,000 ms (one hour).
                GetUpdatesData(m_updatesManager.Callback);
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.CheckForUpdates), (int)TimeSpan.FromHours(1).TotalMilliseconds,
                    WeakDelegate.From<object>(ServiceScheduleTimerFired));
            }
        }

        public override void Init(ICommunicationAdapter snmpAdapter)
        {
            IsConnected = true;
            // The service is started only when it is not already running, and always before the
            // device and base initialisation below.
            if (!m_service.IsRunning)
            {
                m_service.StartWork();
            }

            _syncDevice.Init();
            base.Init(snmpAdapter);

        }

        public override IDiagnosticManager DiagnosticMngr
        {
            // Created on first use. Dispose clears it, so a later read builds a new manager.
            get { return m_diagnosticManager ?? (m_diagnosticManager = new SyncDiagnosticManager()); }
        }


        public override string GetTrapLocation(string ipAddress, string ipv6Address)
        {
            var deviceName = String.Empty;
            // Returns an empty name when there is no device or no IP parameters.
            if (_syncDevice == null || _syncDevice.IpParams == null) return deviceName;

            // Either address may match: when the stored IPv4 equals ipAddress, Location is
            // returned even if the IPv6 addresses differ. An empty stored address never matches.
            if ((!String.IsNullOrEmpty(_syncDevice.IpParams.IPAddress) && _syncDevice.IpParams.IPAddress.Equals(ipAddress))
                || (!String.IsNullOrEmpty(_syncDevice.IpParams.IPv6Address) && _syncDevice.IpParams.IPv6Address.Equals(ipv6Address)))
            {
                deviceName = _syncDevice.Location;
            }

            return deviceName;
        }

        public override void Dispose()
        {
            // Handlers are detached first, so no transition event reaches the layer while the
            // device logs off and the rest is disposed; base.Dispose runs last.
            RemoveEvents();
            if (_syncDevice != null)
            {
                _syncDevice.LogOff();
            }

            if (m_diagnosticManager != null)
            {
                m_diagnosticManager.Dispose();
                m_diagnosticManager = null;
            }

            if (_fileWriterMonitor != null)
            {
                _fileWriterMonitor.Dispose();
            }

            if (_fileWriterUtilization != null)
            {
                _fileWriterUtilization.Dispose();
            }

            base.Dispose();
        }

        /// <summary>A sync unit keeps no performance tables.</summary>
        public override IPerfMonitorManager GetPerfMonitorManager(IDevice device)
        {
            return null;
        }

        /// <summary>A sync unit has no radio bands: the list is empty.</summary>
        public override void GetBands(Action<AsyncResponceEventArgs<IList<IBand>>> resultCallback)
        {
            resultCallback(new AsyncResponceEventArgs<IList<IBand>>(new List<IBand>()));
        }

        /// <summary>A sync unit has no radio bands to change to.</summary>
        public override void ChangeBand(IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> resultCallback)
        {
            resultCallback(new AsyncResponceEventArgs<IChangeBandResponse>("A sync unit has no bands to change.", new NotSupportedException()));
        }

        public override List<string> GetDevicesForSWU()
        {
            // The address is listed once, as the other data layers list their local unit.
            return new List<String> { SyncDevice.IpParams.IPAddress };
        }

        protected override void GetUpdatesData(ResultCallback<IUIResponse> callback)
        {
            // The schedule reply goes to callback; AddUpdatesToScheduler passes the update
            // manager's callback here.
            _syncDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetUpdatesSchedule, callback);
        }

        protected override List<IDevice> GetDevices()
        {
            return new List<IDevice> { SyncDevice };
        }

        protected override string GetMonitorFileHeader(string textDelimiter = "\t")
        {
            return _monitorFileHelper.GetHeaderRow(textDelimiter);
        }

        protected override string GetMonitorRow(bool fromDiagnostic, string textDelimiter = "\t")
        {
            var sbMonitor = new System.Text.StringBuilder();
            _monitorFileHelper.GetDataRow(SyncDevice, sbMonitor, textDelimiter);

            // Only rows written for diagnostics end with a newline.
            if (fromDiagnostic)
            {
                sbMonitor.Append(Environment.NewLine);
            }

            return sbMonitor.ToString();
        }

        /// <summary>
        /// Subscribes to the device state machine, whose transitions drive the disconnect handling;
        /// RemoveEvents detaches the same handler.
        /// </summary>
        protected override void AddEvents()
        {
            base.AddEvents();
            _syncDevice.StateMachine.TransitionCompleted += SyncStateMachineTransitionCompleted;
        }

        protected override void RemoveEvents()
        {
            base.RemoveEvents();
            _syncDevice.StateMachine.TransitionCompleted -= SyncStateMachineTransitionCompleted;
        }

        public override void ChangeTarget(string newIpAddress)
        {
            _syncDevice.ChangeTarget(newIpAddress);
        }

        public override void ResetAllDevices()
        {
            // Resets the single device with no completion callback.
            ResetDevice(new List<IDevice> { _syncDevice }, null);
        }

        public ISyncDevice SyncDevice
        {
            get { return _syncDevice; }
        }

        /// <summary>
        /// A sync layer has no local device, so callers receive null.
        /// </summary>
        public override ILocalDevice LocalDevice
        {
            get { return null; }
        }
        /// <summary>
        /// Auto re-alignment is reported as unsupported for every device.
        /// </summary>
        public override bool IsAutoReAlignmentSupported(IDevice device)
        {
            return false;
        }
    }
}
