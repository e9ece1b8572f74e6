/*
 * Runs a manual antenna alignment on a CPE device. It sends alignment-mode commands through
 * CpeDevice, polls angle and measurement data on one shared TimerComponent, and turns each reply
 * into an event for AntennaAlignmentStateMachine. The state machine calls back into the On...
 * handlers, which set OverallProcessState, change the current aim's AimState, and add or remove
 * scheduler actions keyed by eMpScheduleActions. CollectionHelper holds the aims: NextElemnet is
 * the aim being worked on, and FindBestRequired decides whether a finished measurement advances to
 * the next aim or moves to the best one. FinishAlignmentProcess sends the exit command, and
 * Dispose stops the timer.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALImpl.StateMachines;
using eMpScheduleActions = WmuxCommonCS.BLConsts.eMpScheduleActions;
using CpeOperationCmd = WmuxCommonCS.BLConsts.CpeOperationCmd;

namespace WmuxDALImpl.AntennaAlignment
{
    /// <summary>
    /// Acts as both the data-layer element and the IAlignmentStateMachine target. The state machine
    /// it owns is built with this instance, so events sent through SendEvent come back as calls to
    /// the On... handlers below.
    /// </summary>
    public class AntennaAlignmentElement : LogoFX.Data.Model, IAntennaAlignmentElement, IAlignmentStateMachine, IDisposable
    {
        /// <summary>
        /// Intervals and timeouts passed to the scheduler, in the units TimerComponent uses. They
        /// cover status and measurement polling, the default angle polling (also the timer's base
        /// interval), the fixation hold, the stabilization wait, the sync wait before status
        /// monitoring, and the repeat of the DFS/ACS disable command.
        /// </summary>
        private const int DEFAULT_MONITOR_INTERVAL = 1000;
        private const int ANGLE_SAMPLING_INTERVAL = 200;
        private const int FIXATION_TIMEOUT = 3000;
        private const int STABILIZE_ANTENNA_TIME = 2000;
        private const int SINC_TIME_OUT = 5000;
        private const int DFS_ACS_DISABLE_INTERVAL = 20000;

        /// <summary>
        /// Angle polling interval read from the registry. Values below 100 fall back to
        /// ANGLE_SAMPLING_INTERVAL, so a registry value of 50 gives 200, while 500 stays 500.
        /// </summary>
        private int _samplingInterval;
        /// <summary>
        /// When set, GetMonitorData reports ReadyToAlign on its first tick without waiting for the
        /// device link state to change.
        /// </summary>
        private bool _isSatarWithNoSyncAllowed;
        /// <summary>
        /// Set when a fixation starts and cleared when the fixation timeout fires or on restart.
        /// While it is set, in-range angle readings raise no InRange event.
        /// </summary>
        private bool _fixationInProcess;

        private readonly TimerComponent _scheduleTimer;
        private readonly AntennaAlignmentStateMachine _stateMachine;

        /// <summary>
        /// Starts as the state cast from 1. GetMonitorData replaces it only while it still holds
        /// that value, so ReadyToAlign is raised once per run until ResetFlagsAndMembers restores
        /// it.
        /// </summary>
        private BLConsts.eCpeStates _initialLinkState;
        private AlignmentStates _overallProcessState;
        private AlignmentCollectionHelper _collectionHelper;

        private ObservableCollection<IAimingElement> _aimingElementsCollection;
        private IAimingElement _bestElement;

        #region Elements stuff

        public event Action<int> CurrentAngleChanged;
        public event Action OnContinueAlignment;
        public event Action OnRestartAlignment;

        public ICpeDirect CpeDevice { get; private set; }
        public int CurrentAngle { get; set; }

        /// <summary>
        /// The setter raises the change notification on every assignment, including when the same
        /// value is written again.
        /// </summary>
        public AlignmentStates OverallProcessState
        {
            get { return _overallProcessState; }
            set
            {
                _overallProcessState = value;
                NotifyOfPropertyChange( () => OverallProcessState);
            }
        }

        public IAimingElement BestElement
        {
            get { return _bestElement; }
            set
            {
                _bestElement = value;
                NotifyOfPropertyChange(()=>BestElement);
            }
        }

        /// <summary>
        /// The helper is created on first read and its ElementAdded is wired at that moment only.
        /// Members go through this property rather than the field, so the helper and its forwarding
        /// exist before any aim call.
        /// </summary>
        public AlignmentCollectionHelper CollectionHelper
        {
            get
            {
                if (_collectionHelper != null)
                    return _collectionHelper;

                _collectionHelper = new AlignmentCollectionHelper();
                _collectionHelper.ElementAdded += CollectionHelperOnElementAdded;
                return _collectionHelper;
            }
        }

        public event Action<IAimingElement> AddElementRequired;

        /// <summary>
        /// Re-raises each aim the helper adds as AddElementRequired; nothing happens when there are
        /// no subscribers.
        /// </summary>
        private void CollectionHelperOnElementAdded(AimingElement aimingElement)
        {
            if (AddElementRequired != null)
                AddElementRequired(aimingElement);
        }

        /// <summary>
        /// The first read caches the helper's collection in the field, and later reads return that
        /// cached instance.
        /// </summary>
        public ObservableCollection<IAimingElement> AimingElementsCollection
        {
            get { return _aimingElementsCollection ?? (_aimingElementsCollection = CollectionHelper.AimingElementsCollection); }
        }

        #endregion


        #region Ctor and dctor

        /// <summary>
        /// The CCpeManagerDirect is stored through its ICpeDirect interface. The registry is read
        /// last, so _samplingInterval and the debug flags are set before any action is scheduled.
        /// </summary>
        public AntennaAlignmentElement(CCpeManagerDirect cpe)
        {
            CpeDevice = cpe;
            _stateMachine = new AntennaAlignmentStateMachine(this);
            _scheduleTimer = new TimerComponent(ANGLE_SAMPLING_INTERVAL);
            _initialLinkState = (BLConsts.eCpeStates)1;
            UpdateDataFromRegistry();
        }

        #endregion

        #region Polling data

        /// <summary>
        /// Status-monitoring tick, registered by SyncTimeOutFinished. In no-sync mode the first
        /// tick moves the stored state from 1 to 4 and sets ReadyToAlign. Otherwise it waits until
        /// the device LinkState differs from the value 1, stores that state and sets ReadyToAlign.
        /// After either path the stored state no longer equals 1, so later ticks change nothing
        /// until a restart resets it.
        /// </summary>
        private void GetMonitorData(object obj)
        {
            if (OverallProcessState == AlignmentStates.Failure)
                return;

            if (_isSatarWithNoSyncAllowed)
            {
                if (_initialLinkState == (BLConsts.eCpeStates)1)
                {
                    _initialLinkState = (BLConsts.eCpeStates)4;
                    OverallProcessState = AlignmentStates.ReadyToAlign;
                }
            }
            else if (CpeDevice.LinkState != (BLConsts.eCpeStates)1 && _initialLinkState == (BLConsts.eCpeStates)1)
            {
                _initialLinkState = CpeDevice.LinkState;
                OverallProcessState = AlignmentStates.ReadyToAlign;
            }
        }

        /// <summary>
        /// Angle poll; the reply is handled by AlignmentDataReceived.
        /// </summary>
        private void GetAlignmentData(object obj)
        {
            CpeDevice.GetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptCpeModemAlignment, AlignmentDataReceived);
        }

        /// <summary>
        /// Measuring-progress poll; the reply is handled by AlignmentMeasuringPollingDataReceived.
        /// </summary>
        private void GetMeasuringPollingData(object obj)
        {
            CpeDevice.GetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptCpeModemAlignmentMeasuringPolling, AlignmentMeasuringPollingDataReceived);
        }

        /// <summary>
        /// The stabilize action is registered as continuous. It removes itself before sending
        /// AntennaStabilized so the event fires once per unstable-antenna abort.
        /// </summary>
        private void StabilizeAntennaTimePassed(object obj)
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: AntennaStabilized from StabilizeAntennaTimePassed()");
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAimingStabilizeTimeOut);
            SendEvent(AlignmentEventIds.AntennaStabilized);
        }

        /// <summary>
        /// Removes the continuous fixation action and clears the flag, so the next in-range angle
        /// reading sends InRange.
        /// </summary>
        private void OnAimingFixationFinished(object o)
        {
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAimingFixationTimeOut);
            _fixationInProcess = false;
        }

        /// <summary>
        /// Runs SINC_TIME_OUT after ContinueAlignmentRequest. It drops the one-shot sync action and
        /// starts status monitoring at DEFAULT_MONITOR_INTERVAL.
        /// </summary>
        private void SyncTimeOutFinished(object obj)
        {
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionSincTimeout);
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionMPStatusMonitoring), 
                DEFAULT_MONITOR_INTERVAL, GetMonitorData);
        }

        #endregion

        #region Get data handlers

        /// <summary>
        /// Maps each measuring report to the state machine. Stable or finished-cyclic reports send
        /// MeasuringFinished, and OnMeasuringFinished then stops this polling. A first-complete
        /// report only refreshes the aim's progress on the UI thread. Wrong data sends
        /// UnstableAntenna. Stop, failure and abort reports end the polling themselves.
        /// </summary>
        private void AlignmentMeasuringPollingDataReceived(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev == null || ev.Responce == null)
            {
                GlobalMethods.Log("ERROR::AntennaAlignmentElement: Measuring Polling data is null");
                return;
            }
            GlobalMethods.Log("Measuring Polling data received: " + ev.Responce.DataObject);
            var data = ev.Responce.DataObject as IAlignmentPollingData;
            
            if (data == null)
            {
                GlobalMethods.Log("ERROR in Measuring Polling data: " + ev.Responce.DataObject);
                return;
            }

            // Report states not listed here are ignored, and polling continues at
            // DEFAULT_MONITOR_INTERVAL.
            switch (data.ReportStat)
            {
                case AlignmentReportStates.StatStable:
                case AlignmentReportStates.StatFinishedContiniousCyclic:
                    GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: MeasuringFinished from AlignmentMeasuringPollingDataReceived()");
                    SendEvent(AlignmentEventIds.MeasuringFinished);
                    break;

                case AlignmentReportStates.StatCompleteFirst:
                    Dispatch.BeginOnUiThread(() => CollectionHelper.NextElemnet.UpdateProcessState(data));
                    break;

                case AlignmentReportStates.StatWrongData:
                    GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: UnstableAntenna from AlignmentMeasuringPollingDataReceived()");
                    SendEvent(AlignmentEventIds.UnstableAntenna);
                    break;

                // Stop, failure and abort reports stop the progress polling and send
                // MeasuringAborted, so the abort handling runs for this aim.
                case AlignmentReportStates.StatStoping:
                case AlignmentReportStates.StatAlignmentFailure:
                case AlignmentReportStates.StatAbort:
                    RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring);
                    GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: MeasuringAborted from AlignmentMeasuringPollingDataReceived()");
                    SendEvent(AlignmentEventIds.MeasuringAborted);
                    break;
            }
        }


        /// <summary>
        /// Final statistics for an ordinary aim. A missing response returns with no state change. A
        /// missing data object is only logged, and the run still advances. After that the run
        /// either moves to the best aim or selects the next aim and restarts angle polling.
        /// </summary>
        private void AlignmentFinalDataReceived(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev == null || ev.Responce == null)
            {
                GlobalMethods.Log("ERROR::AntennaAlignmentElement: Alignment Final Data data is null");
                return;
            }
            GlobalMethods.Log("Alignment Final data received: " + ev.Responce.DataObject);
            
            var data = ev.Responce.DataObject as IAlignmentFinalData;
            
            if (data == null)
            {
                GlobalMethods.Log("Alignment Final data is Null");
            }
            else
            {
                IAlignmentFinalData fileData;
                // In debug-from-file mode, a stored record for the current aim's OwnAngle replaces
                // the device data when one is found.
                if (AlignmentDebugFileHelper.DebugDataFromFileMode && AlignmentDebugFileHelper.GetAlignmentDataFromFile(CollectionHelper.NextElemnet.OwnAngle, out fileData))
                    data = fileData;

                Dispatch.OnUiThread(() => CollectionHelper.NextElemnet.UpdateFinalData(data));
            }

            // This runs even when the data object was null, so a bad reply does not stall the
            // sequence.
            OverallProcessState = AlignmentStates.OperationalData;

            if (CollectionHelper.FindBestRequired)
            {
                GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: MoveToBest from AlignmentFinalDataReceived()");
                SendEvent(AlignmentEventIds.MoveToBest);
            }
            else
            {
                CollectionHelper.SetNextAimInCollection();
                AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentDataMonitoring), 
                    _samplingInterval, GetAlignmentData);
            }
        }


        /// <summary>
        /// Final statistics for the last measurement at the best aim. The run ends in Failure when
        /// data is missing or either throughput is zero. For example, downlink 0 with uplink 30
        /// gives Failure, while 20 and 30 update the aim and give Success.
        /// </summary>
        private void LastAlignmentFinalDataReceived(AsyncResponceEventArgs<IUIResponse> ev)
        {
            // An empty response ends the run in Failure.
            if (ev == null || ev.Responce == null)
            {
                GlobalMethods.Log("ERROR::AntennaAlignmentElement: Last Alignment Final Data data is null");
                OverallProcessState = AlignmentStates.Failure;
                return;
            }
            GlobalMethods.Log("Last Alignment Final data received: " + ev.Responce.DataObject);
            var data = ev.Responce.DataObject as IAlignmentFinalData;

            if (data == null)
            {
                GlobalMethods.Log("Alignment Final data is Null");
                OverallProcessState = AlignmentStates.Failure;
                return;
            }

            if (data.DownlinkTput == 0 || data.UplinkTput == 0)
            {
                OverallProcessState = AlignmentStates.Failure;
                return;
            }

            Dispatch.OnUiThread(() => CollectionHelper.NextElemnet.UpdateFinalData(data));
            OverallProcessState = AlignmentStates.Success;
        }


        /// <summary>
        /// DataObject is unboxed as an int angle. The angle is applied on the UI thread without
        /// waiting, so the angle state is updated there rather than on the reply thread.
        /// </summary>
        private void AlignmentDataReceived(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev.Responce == null || ev.Responce.DataObject == null)
            {
                GlobalMethods.Log("Alignment data is null");
                return;
            }
            GlobalMethods.Log("Alignment data received: " + ev.Responce.DataObject);
            var newAngle = (int)ev.Responce.DataObject;
            Dispatch.BeginOnUiThread(() => UpdateCurrentAngle(newAngle));
        }

        /// <summary>
        /// Ignored once the run is in Failure. Otherwise it stores the angle, raises
        /// CurrentAngleChanged, then sends InRange if the current aim covers the angle or Aiming if
        /// it does not. An event goes out on every reading, so out-of-range polls repeat Aiming.
        /// During fixation, in-range readings send nothing, but out-of-range readings still send
        /// Aiming.
        /// </summary>
        private void UpdateCurrentAngle(int newAngle)
        {
            if (OverallProcessState == AlignmentStates.Failure)
                return; //allow only one failure event

            CurrentAngle = newAngle;

            if (CurrentAngleChanged != null)
                CurrentAngleChanged(newAngle);

            if (CollectionHelper.NextElemnet.IsInRange(newAngle))
            {
                if (_fixationInProcess) 
                    return;

                GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: InRange from UpdateCurrentAngle()");
                SendEvent(AlignmentEventIds.InRange);
            }
            else
            {
                GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: Aiming from UpdateCurrentAngle()");
                SendEvent(AlignmentEventIds.Aiming);
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Called only from Dispose.
        /// </summary>
        private void StopScheduler()
        {
            _scheduleTimer.Stop();
            GlobalMethods.Log("m_scheduleTimer - stopped",true);
        }

        #endregion

        #region Scheduler

        /// <summary>
        /// Registers a blocking, continuous action keyed by Id when one is set, otherwise by
        /// ActionName. A continuous action keeps firing until it is unregistered, which is why
        /// one-shot handlers remove themselves.
        /// </summary>
        private void AddActionToScheduler(SchedulerData schedulerData, int interval, Action<object> handler)
        {
            GlobalMethods.Log(string.Format("ALIGNMENT DEBUG: Added to scheduler {0} interval {1}.", schedulerData.ActionName, interval));
            if (schedulerData.Id != null)
            {
                _scheduleTimer.Register(schedulerData.Id, schedulerData, interval, TimerModes.Blocking | TimerModes.Continuous, handler);
            }
            else
            {
                _scheduleTimer.Register(schedulerData.ActionName, schedulerData, interval, TimerModes.Blocking | TimerModes.Continuous, handler);
            }
        }

        /// <summary>
        /// Unregisters the named action. Handlers call this before re-adding the same action so
        /// that only one registration of it is active.
        /// </summary>
        private void RemoveActionFromScheduler(eMpScheduleActions actionName)
        {
            GlobalMethods.Log(string.Format("ALIGNMENT DEBUG: Added to scheduler {0}.", actionName));
            _scheduleTimer.Unregister(actionName);
        }

        #endregion

        #region Helpers

        /// <summary>
        /// Restores the link-state marker so GetMonitorData can raise ReadyToAlign again, and
        /// clears any pending fixation block.
        /// </summary>
        private void ResetFlagsAndMembers()
        {
            _initialLinkState = (BLConsts.eCpeStates)1;
            _fixationInProcess = false;
        }

        /// <summary>
        /// Reads the polling interval, the debug-file flags and no-sync mode from the registry. The
        /// interval is clamped to the default when it is below 100.
        /// </summary>
        private void UpdateDataFromRegistry()
        {
            _samplingInterval = AlignmentRegistryReader.DebugAlignmentPollingIntervalViaReg();
            if (_samplingInterval < 100)
                _samplingInterval = ANGLE_SAMPLING_INTERVAL;
            AlignmentDebugFileHelper.DebugMode = AlignmentRegistryReader.DebugCreateFileViaReg();
            AlignmentDebugFileHelper.DebugDataFromFileMode = AlignmentRegistryReader.DebugAlignmentDataFromFileViaReg();
            _isSatarWithNoSyncAllowed = AlignmentRegistryReader.DebugNoSincAlignmentAllowedViaReg();
        }

        #endregion

        #region State Machine handlers
        
        /// <summary>
        /// Selects the next aim before setting Initial, and stops angle polling.
        /// </summary>
        public void OnInitialState()
        {
            CollectionHelper.SetNextAimInCollection();
            GlobalMethods.Log("ALIGNMENT DEBUG: Initial state entered");
            OverallProcessState = AlignmentStates.Initial;
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentDataMonitoring);
        }

        /// <summary>
        /// Marks the current aim as Aiming. Removing angle polling before adding it again restarts
        /// the polling with a single registration.
        /// </summary>
        public void OnAimingProcess()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Aiming Process entered");
            OverallProcessState = AlignmentStates.OperationalData;
            CollectionHelper.NextElemnet.AimState = AimStates.Aiming;
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentDataMonitoring);
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentDataMonitoring),
                _samplingInterval, GetAlignmentData);
        }

        /// <summary>
        /// Stops progress polling, marks the aim HaveStatistics and requests final data. The reply
        /// is handled by AlignmentFinalDataReceived.
        /// </summary>
        public void OnMeasuringFinished()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Measuring Finished entered");
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring);
            CollectionHelper.NextElemnet.AimState = AimStates.HaveStatistics;
            CpeDevice.GetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptCpeModemAlignmentFinal, AlignmentFinalDataReceived);
            AlignmentDebugFileHelper.CollectDebugInfoData();
        }

        /// <summary>
        /// After the stabilize wait, resumes angle polling so the antenna is aimed at the same aim
        /// again.
        /// </summary>
        public void OnStabilizedAnt()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Aiming Process after stabilize entered");
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring);
            OverallProcessState = AlignmentStates.OperationalData;
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentDataMonitoring), _samplingInterval, GetAlignmentData);
        }

        /// <summary>
        /// Same as OnStabilizedAnt, but for the last phase: the state becomes OperationalLastData
        /// instead of OperationalData.
        /// </summary>
        public void OnLastStabilizedAnt()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Aiming Process after stabilize entered");
            OverallProcessState = AlignmentStates.OperationalLastData;
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring);
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentDataMonitoring), _samplingInterval, GetAlignmentData);
        }

        /// <summary>
        /// Marks the aim OnAim and sets the fixation flag for FIXATION_TIMEOUT. In-range readings
        /// during that time cannot restart fixation.
        /// </summary>
        public void OnFixation()
        {
            CollectionHelper.NextElemnet.AimState = AimStates.OnAim;
            OverallProcessState = AlignmentStates.Fixation;
            _fixationInProcess = true;
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAimingFixationTimeOut), FIXATION_TIMEOUT, OnAimingFixationFinished);
        }

        /// <summary>
        /// Handles an aborted measurement like a finished one that has no final data. MoveToBest is
        /// sent from a new thread after DelayedEventStarter's pause, rather than inside this
        /// handler, which the state machine calls.
        /// </summary>
        public void OnMeasuringAborted()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Measuring Aborted entered");
            CollectionHelper.NextElemnet.AimState = AimStates.HaveStatistics;
            OverallProcessState = AlignmentStates.OperationalData;
            if (CollectionHelper.FindBestRequired)
            {
                GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: MoveToBest from AlignmentFinalDataReceived()");
                var t = new Thread(() => DelayedEventStarter(AlignmentEventIds.MoveToBest));
                t.Start();
            }
            else
            {
                CollectionHelper.SetNextAimInCollection();
                AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentDataMonitoring), _samplingInterval, GetAlignmentData);
            }
        }

        /// <summary>
        /// Stops angle polling and sets InProgress, or LockRequired when the current aim is the
        /// best one. It then sends the Stat alignment mode. If the set fails, MeasuringAborted is
        /// sent. If it succeeds, the aim is marked AimMeasuring, the debug file is written and
        /// progress polling starts.
        /// </summary>
        public void OnMeasuringProcess()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Measuring process entered");
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentDataMonitoring );
            OverallProcessState = AlignmentStates.InProgress;

            if (CollectionHelper.NextElemnet.IsBest)
                OverallProcessState = AlignmentStates.LockRequired;

            CpeDevice.SetAttributeData(MibAttributes.AlignmentCmd, (int)AlignmentMode.Stat);
            CpeDevice.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptSetGeneralDataRequest, ev =>
            {
                if (ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.eSNMPerrNoErr)
                {
                    SendEvent(AlignmentEventIds.MeasuringAborted);
                    ErrorLogger.AddToLog("ERROR: Problem to set EvaluateCurrentManualAngle", string.Empty);
                    return;
                }

                Dispatch.OnUiThread(() => CollectionHelper.NextElemnet.AimState = AimStates.AimMeasuring);
                AlignmentDebugFileHelper.WriteToDebugFile(CollectionHelper.NextElemnet, CurrentAngle);
                AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring), DEFAULT_MONITOR_INTERVAL, GetMeasuringPollingData);
            });
        }

        /// <summary>
        /// Last-phase version of OnMeasuringProcess: it uses OperationalNoFixed mode, sets
        /// LastInProgress and writes the debug entry with the last flag.
        /// </summary>
        public void OnLastMeasuring()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Last Measuring Entered");
            OverallProcessState = AlignmentStates.LastInProgress;
            CpeDevice.SetAttributeData(MibAttributes.AlignmentCmd, (int)AlignmentMode.OperationalNoFixed);
            CpeDevice.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptSetGeneralDataRequest, ev =>
            {
                if (ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.eSNMPerrNoErr)
                {
                    SendEvent(AlignmentEventIds.MeasuringAborted);
                    ErrorLogger.AddToLog("ERROR: Problem to set EvaluateCurrentManualAngle", string.Empty);
                    return;
                }
                Dispatch.OnUiThread(() => CollectionHelper.NextElemnet.AimState = AimStates.AimMeasuring);
                AlignmentDebugFileHelper.WriteToDebugFile(CollectionHelper.NextElemnet, CurrentAngle, true);
                AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring), DEFAULT_MONITOR_INTERVAL, GetMeasuringPollingData);
            });
        }

        /// <summary>
        /// Asks the helper, on the UI thread, to pick the best aim for the current asymmetric
        /// ratio, and its result sets isBestValid. A valid pick becomes BestElement and angle
        /// polling restarts. Otherwise NoBestDetected is sent later from a new thread.
        /// </summary>
        public void OnMoveToBest()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Move to best entered");
            var isBestValid = false;
            Dispatch.OnUiThread(() => isBestValid = CollectionHelper.SetBestElement(CpeDevice.AsymmetricConfig.CurrentRatio));
            
            if (!isBestValid)
            {
                var t = new Thread(() => DelayedEventStarter(AlignmentEventIds.NoBestDetected));
                t.Start();
            }
            else
            {
                BestElement = CollectionHelper.NextElemnet;
                OverallProcessState = AlignmentStates.OperationalLastData;
                AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentDataMonitoring), _samplingInterval, GetAlignmentData);
            }
        }

        /// <summary>
        /// Stops progress polling and requests the last final data. LastAlignmentFinalDataReceived
        /// decides between Success and Failure.
        /// </summary>
        public void OnAlignmentFinished()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Alignment finished entered");
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring);
            CpeDevice.GetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptCpeModemAlignmentFinal, LastAlignmentFinalDataReceived);
            AlignmentDebugFileHelper.CollectDebugInfoData();
        }

        /// <summary>
        /// Stops angle polling and ends the run in Failure.
        /// </summary>
        public void OnNoBestDetected()
        {
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentDataMonitoring);
            OverallProcessState = AlignmentStates.Failure;
        }

        /// <summary>
        /// Last-phase fixation. It uses the same flag and timeout as OnFixation, but the state
        /// stays OperationalLastData.
        /// </summary>
        public void OnLastFixation()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Last Fixation entered");
            CollectionHelper.NextElemnet.AimState = AimStates.OnAim;
            OverallProcessState = AlignmentStates.OperationalLastData;
            _fixationInProcess = true;
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAimingFixationTimeOut), FIXATION_TIMEOUT, OnAimingFixationFinished);
        }

        /// <summary>
        /// Re-targets the best aim in the last phase and restarts angle polling with a single
        /// registration.
        /// </summary>
        public void OnLastAiming()
        {
            CollectionHelper.NextElemnet.AimState = AimStates.Aiming;
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentDataMonitoring);
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAlignmentDataMonitoring), _samplingInterval, GetAlignmentData);
        }

        public void OnLastMeasuringAborted()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Last Alignment Aborted entered");
            OverallProcessState = AlignmentStates.Failure;
        }

        /// <summary>
        /// Clears the aim's progress, shows WrongData, stops progress polling and waits
        /// STABILIZE_ANTENNA_TIME before sending AntennaStabilized.
        /// </summary>
        public void OnAbortedUnstableAnt()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Aborted due to unstable antenna");
            CollectionHelper.NextElemnet.ClearProgress();
            OverallProcessState = AlignmentStates.WrongData;
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentMeasuringPollingDataMonitoring);
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAimingStabilizeTimeOut), STABILIZE_ANTENNA_TIME, StabilizeAntennaTimePassed);
        }

        /// <summary>
        /// Has no effect after a Failure; otherwise it stops angle polling and shows LockRequired.
        /// </summary>
        public void OnLockRequired()
        {
            if (OverallProcessState == AlignmentStates.Failure)
                return;
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentDataMonitoring);
            OverallProcessState = AlignmentStates.LockRequired;
        }

        #endregion

        #region Actions handlers

        /// <summary>
        /// Passes a null argument array through to the overload below.
        /// </summary>
        protected void SendEvent(AlignmentEventIds eventId)
        {
            SendEvent(eventId, null);
        }

        /// <summary>
        /// Sends the event and runs the state machine on the caller's thread, so the matching On...
        /// handler runs before this returns. Exceptions are logged and not rethrown.
        /// </summary>
        protected void SendEvent(AlignmentEventIds eventId, params object[] args)
        {
            try
            {
                if (_stateMachine != null)
                {
                    GlobalMethods.Log(string.Format("Event - {0}  Sent to Antenna Alignment state machine",eventId));
                    _stateMachine.Send((int)eventId,args);
                    _stateMachine.Execute();
                }
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        // Used to trigger a new event after current configuration was performed  
        private void DelayedEventStarter(AlignmentEventIds ev)
        {
            Thread.Sleep(100);
            SendEvent(ev);
        }

        /// <summary>
        /// Starts the test on the FTA controller and arms the one-shot sync timeout, which later
        /// switches to status monitoring. It then resets the debug process id and raises
        /// OnContinueAlignment.
        /// </summary>
        public void ContinueAlignmentRequest()
        {
            IoC.Get<IDataAccess>().FtaController.StartTest();
            AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionSincTimeout), SINC_TIME_OUT, SyncTimeOutFinished);
            OverallProcessState = AlignmentStates.Initial;
            AlignmentDebugFileHelper.ResetAlignmentProcessId();
            if (OnContinueAlignment != null)
                OnContinueAlignment();
        }

        /// <summary>
        /// Sends the Initial alignment mode. Only on a successful reply does it disable DFS/ACS,
        /// schedule that command to repeat every DFS_ACS_DISABLE_INTERVAL, select the first aim,
        /// send Aiming and renew the debug file. On error it only logs.
        /// </summary>
        public void StartAlignmentProcess()
        {
            CpeDevice.SetAttributeData(MibAttributes.AlignmentCmd, (int)AlignmentMode.Initial);
            CpeDevice.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptSetGeneralDataRequest, ev =>
            {
                if (ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.eSNMPerrNoErr)
                {
                    ErrorLogger.AddToLog("ERROR: Problem to set Start Alignment process and initialize the GYRO", string.Empty);
                    return;
                }
                DisableDfsAndAcs();
                AddActionToScheduler(new SchedulerData(eMpScheduleActions.eMpActionAcsDfsOff), DFS_ACS_DISABLE_INTERVAL, DisableDfsAndAcs);
                CollectionHelper.SetNextAimInCollection();
                GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: Aiming from StartAlignmentProcess()");
                SendEvent(AlignmentEventIds.Aiming);
                AlignmentDebugFileHelper.ReNewDebugFile();
            });
        }

        /// <summary>
        /// The optional parameter lets this serve both as a direct call and as the scheduler's
        /// Action&lt;object&gt; handler. The reply is not awaited.
        /// </summary>
        private void DisableDfsAndAcs(object o=null)
        {
            var cpeCommand = new CpeOperationCmd { Operation = GlobalConsts.CpeOperation.AcsSetParam, Parameter = 1};

            CpeDevice.SetAttributeData(MibAttributes.HsuServiceCommandStr, cpeCommand.ToString());
            CpeDevice.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptSetGeneralDataRequest, null);
        }

        /// <summary>
        /// Stops status monitoring, angle polling and the repeating DFS/ACS command, then clears
        /// all aims. It raises OnRestartAlignment, resets the flags, and only then sends Restart,
        /// so the state machine starts from a clean collection.
        /// </summary>
        public void ReStartAlignmentProcess()
        {
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionMPStatusMonitoring);
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAlignmentDataMonitoring);
            RemoveActionFromScheduler(eMpScheduleActions.eMpActionAcsDfsOff);
            CollectionHelper.ClearAllAims();
            if (OnRestartAlignment != null)
                OnRestartAlignment();
            ResetFlagsAndMembers();
            GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: Restart from ReStartAlignmentProcess()");
            SendEvent(AlignmentEventIds.Restart);
        }

        public void ContinueToLastMeasuring()
        {
            GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: AntennaLocked from ContinueToLastMeasuring()");
            SendEvent(AlignmentEventIds.AntennaLocked);
        }

        /// <summary>
        /// Same branch as at the end of AlignmentFinalDataReceived, but it does not restart angle
        /// polling.
        /// </summary>
        public void ResetNextElement()
        {
            if (CollectionHelper.FindBestRequired)
            {
                GlobalMethods.Log("ALIGNMENT DEBUG: Sending Event to SM: MoveToBest from AlignmentFinalDataReceived()");
                SendEvent(AlignmentEventIds.MoveToBest);
            }
            else
            {
                CollectionHelper.SetNextAimInCollection();
            }
        }

        /// <summary>
        /// Sends Exit mode, and the reply stops the repeating DFS/ACS command either way. On error
        /// it sets Failure and calls resp(false) on the UI thread. On success it sets Error, writes
        /// the comma-separated table and calls resp(true) on the UI thread.
        /// </summary>
        public void FinishAlignmentProcess(Action<bool> resp)
        {
            CpeDevice.SetAttributeData(MibAttributes.AlignmentCmd, (int)AlignmentMode.Exit);
            CpeDevice.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptSetGeneralDataRequest, ev =>
            {
                RemoveActionFromScheduler(eMpScheduleActions.eMpActionAcsDfsOff);
                if (ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.eSNMPerrNoErr)
                {
                    ErrorLogger.AddToLog("ERROR: Problem to set Finish Alignment process", string.Empty);
                    Dispatch.BeginOnUiThread(() =>
                    {
                        OverallProcessState = AlignmentStates.Failure;
                        resp(false);
                    });

                    return;
                }

                OverallProcessState = AlignmentStates.Error;
                AlignmentDebugFileHelper.FlashTableData(CollectionHelper, ",");
                Dispatch.BeginOnUiThread(() => resp(true));
            });
        }

        /// <summary>
        /// Sends Stop only while a measurement is running, that is, in InProgress or
        /// LastInProgress. The resulting stop report then arrives through the measuring poll.
        /// </summary>
        public void StopProcess()
        {
            if (OverallProcessState != AlignmentStates.InProgress && OverallProcessState != AlignmentStates.LastInProgress)
                return;
            CpeDevice.SetAttributeData(MibAttributes.AlignmentCmd, (int)AlignmentMode.Stop);
            CpeDevice.SetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptSetGeneralDataRequest, null);
        }

        #endregion

        #region IDisposable

        /// <summary>
        /// Stops the shared scheduler timer so no further polling callbacks are started.
        /// </summary>
        public void Dispose()
        {
            StopScheduler();
        }
        #endregion


    }
}
