/*
 * Edits the service settings shared by every CPE of one mobility type and level: downlink and
 * uplink resource counts, delay sensitivity and antenna transmit mode. On activation it subscribes
 * to the BTS state machine and loads the current values from the device, deriving per-CPE maximums
 * from the BTS free pool. Apply compares the edited values with the device and asks for
 * confirmation. It then sends a changed antenna mode to all CPEs of the level at once and, once
 * that succeeds, pushes changed resource attributes one CPE at a time with a 500 ms pause between
 * requests. If the BTS reports Unreachable, the dialog unsubscribes, warns and closes.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using System.Timers;
    using System.Windows;
    using System.Windows.Input;

    using BLConsts = WmuxCommonCS.BLConsts;
    using GlobalConsts = WmuxCommonCS.GlobalConsts;
    using GlobalResource = WmuxCommonCS.GlobalResource;
    using TransitionCompletedEventArgs = WmuxCommonCS.TransitionCompletedEventArgs;
    using TransitionCompletedEventHandler = WmuxCommonCS.TransitionCompletedEventHandler;

    using Caliburn.Micro;

    using Converters = BraveRo.Converters;

    using LogoFX.Infra;

    using Dialogs = BraveRo.Dialogs;
    using Dispatch = System.Windows.Threading.Dispatch;

    using WmuxDALIntefaces;
    using System.Linq;

    using LogoFX.Async;

    internal class UpdateMobilityServiceGen4ViewModel : Screen
    {
        /// <summary>
        /// Free BTS downlink and uplink resources, read from the sector's BTS in InitFields and
        /// used to derive the maximums.
        /// </summary>
        protected int _availableResourcesDl;
        private int _requiredLevelResourcesDl;
        private int _availableResourcesUl;
        private int _requiredLevelResourcesUl;
        private int _maxLevelResourcesDl;
        private int _maxLevelResourcesUl;
        private bool _isBusy;
        /// <summary>
        /// _bts, _device and _sector are set in the constructor; _bts is the sector's BTS, whose
        /// state machine and set requests drive the whole apply flow.
        /// </summary>
        protected IBtsSector _bts;
        protected ICpeRemote _device;
        protected ISector _sector;
        private BLConsts.HsuDelaySensitivities _levelDelaySensitivity;
        private GlobalConsts.eAntennaTxMode _desiredAntennaTxMode;

        #region Properties

        public bool IsBusy
        {
            get
            {
                return _isBusy;
            }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        /// <summary>
        /// True as soon as any of the four edited values differs from what the device currently
        /// reports, and ApplyCommand can run only then. It uses the effective DesiredAntennaTxMode,
        /// so a stored MIMO that reads back as Sectorized is compared as Sectorized.
        /// </summary>
        internal bool IsDirty
        {
            get
            {
                if (RequiredLevelResourcesDl != _device.NumOfResources.DownLink)
                {
                    return true;
                }

                if (RequiredLevelResourcesUl != _device.NumOfResources.UpLink)
                {
                    return true;
                }

                if (LevelDelaySensitivity != _device.DelaySensitivity)
                {
                    return true;
                }

                if (DesiredAntennaTxMode != _device.Antenna.AntennaTxMode)
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// True if the BTS antenna is single-stream. The device antenna is consulted only when the
        /// device is accessible, so an unreachable device never makes this true by itself.
        /// </summary>
        public bool IsSingleStream
        {
            get
            {
                var btsSingleStream = ((IHaveAntenna)_bts).Antenna.AntennaType == GlobalConsts.eAntennaType.eSingleStream;

                if (!_device.IsAccessible)
                {
                    return btsSingleStream;
                }

                return btsSingleStream || ((IHaveAntenna)_device).Antenna.AntennaType == GlobalConsts.eAntennaType.eSingleStream;
            }
        }

        #endregion

        #region UI Properties

        public int MaxLevelResourcesDl
        {
            get
            {
                return _maxLevelResourcesDl;
            }
            set
            {
                _maxLevelResourcesDl = value;
                NotifyOfPropertyChange(() => MaxLevelResourcesDl);
            }
        }

        public int MaxLevelResourcesUl
        {
            get
            {
                return _maxLevelResourcesUl;
            }
            set
            {
                _maxLevelResourcesUl = value;
                NotifyOfPropertyChange(() => MaxLevelResourcesUl);
            }
        }

        /// <summary>
        /// Constant lower bound of 10 for both resource values, independent of device or BTS.
        /// </summary>
        public int MinLevelResources
        {
            get
            {
                return 10;
            }
        }

        public int RequiredLevelResourcesDl
        {
            get
            {
                return _requiredLevelResourcesDl;
            }
            set
            {
                _requiredLevelResourcesDl = value;
                NotifyOfPropertyChange(() => RequiredLevelResourcesDl);
            }
        }

        public int RequiredLevelResourcesUl
        {
            get
            {
                return _requiredLevelResourcesUl;
            }
            set
            {
                _requiredLevelResourcesUl = value;
                NotifyOfPropertyChange(() => RequiredLevelResourcesUl);
            }
        }

        internal string LinkDisconnectedMsg
        {
            get { return GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine + GlobalResource.DialogWillBeClosed; }
        }

        /// <summary>
        /// When diversity is not supported, a stored MIMO mode reads back as Sectorized, so the UI
        /// and every comparison see Sectorized in that case. The setter ignores an unchanged value,
        /// so no notification is raised for it.
        /// </summary>
        public GlobalConsts.eAntennaTxMode DesiredAntennaTxMode
        {
            get
            {
                if (IsAntennaTxModeConfigurationDisabled && _desiredAntennaTxMode == GlobalConsts.eAntennaTxMode.eMimo)
                {
                    return GlobalConsts.eAntennaTxMode.eSectorized;
                }

                return _desiredAntennaTxMode;
            }
            set
            {
                if (_desiredAntennaTxMode == value)
                {
                    return;
                }
                    _desiredAntennaTxMode = value;
                    NotifyOfPropertyChange(() => DesiredAntennaTxMode);
            }
        }

        public ICpeRemote Device
        {
            get
            {
                return _device;
            }
        }

        /// <summary>
        /// Always true here; it is virtual, so a derived view model may return another value.
        /// </summary>
        public virtual bool DisplayRecommendations
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// The two delay-sensitivity options, in the display order set by the constructor.
        /// </summary>
        public List<string> DelaySensitivities { get; private set; }

        public BLConsts.HsuDelaySensitivities LevelDelaySensitivity
        {
            get
            {
                return _levelDelaySensitivity;
            }
            set
            {
                _levelDelaySensitivity = value;
                NotifyOfPropertyChange(() => LevelDelaySensitivity);
            }
        }

        public string Recommendations
        {
            get
            {
                return GlobalResource.DbaAllocationRecommendationsMobility;
            }
        }

        public List<string> AntennaTxModes { get; set; }

        public bool IsDiversityAntennaTxModeSupported { get; set; }

        /// <summary>
        /// Also true when diversity is unsupported but the current mode is already diversity, so
        /// that mode still appears in the list.
        /// </summary>
        public bool IsAntennaTxModeConfigurationSupported
        {
            get { return IsDiversityAntennaTxModeSupported || DesiredAntennaTxMode == GlobalConsts.eAntennaTxMode.eDiversity; }
        }

        public bool IsAntennaTxModeConfigurationDisabled
        {
            get { return !IsDiversityAntennaTxModeSupported; }
        }
        #endregion
        #region Constructor

        /// <summary>
        /// Takes the sector from the IoC data-access service and uses that sector's BTS. Diversity
        /// counts as supported for every frequency band id except the one whose text is 350102.
        /// AntennaTxModes starts empty and is filled in InitFields.
        /// </summary>
        public UpdateMobilityServiceGen4ViewModel(ICpeRemote device)
        {
            _device = device;
            _sector = IoC.Get<IDataAccess>().Sector;
            _bts = _sector.Bts;
            DelaySensitivities = new List<string> { "Sensitive", "Insensitive" };
            var antennaTxModeToStringConverter = new Converters.AntennaTxModeToStringConverter();
            AntennaTxModes = new List<string>();
            IsDiversityAntennaTxModeSupported = _bts.Antenna.FrequencyBandId.ToString() != "350102";
        }
        #endregion
        #region Event Handlers
        /// <summary>
        /// Only the Unreachable event is acted on. The handler unsubscribes first, so later
        /// transitions are ignored, then queues the message and TryClose on the UI thread through
        /// Dispatch.BeginOnUiThread.
        /// </summary>
        private void BtsStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            var wmuxEventId = (BtsEventID)e.EventID;

            switch (wmuxEventId)
            {
                case BtsEventID.Unreachable:
                    RemoveEvents();
                    Dispatch.BeginOnUiThread
                        (() =>
                            {
                                Dialogs.ViewModels.MessageBoxViewModel
                                    .Show(LinkDisconnectedMsg,
                                            DisplayName,
                                            MessageBoxButton.OK);
                                TryClose();
                            });

                    break;
            }

        }
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(TryClose);
            }
        }
        /// <summary>
        /// A new command object is built on every read; it can execute only while IsDirty is true.
        /// </summary>
        public ICommand ApplyCommand
        {
            get
            {
                return ActionCommand
                    .When(() => IsDirty)
                    .Do(PerformApply);
            }
        }
        #endregion

        #region Private Methods

        private void PerformApply()
        {
            SetDirtyValues();
        }

        /// <summary>
        /// Sets the title with the device's mobility level, subscribes to BTS transitions and loads
        /// the fields; OnDeactivate removes the subscription again.
        /// </summary>
        protected override void OnActivate()
        {
            DisplayName = string.Format("{0} (Level {1})", GlobalResource.WindowNameUpdate, _device.MobilityLevel);
            AddEvents();
            InitFields();
        }

        protected override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            RemoveEvents();
        }

        private void AddEvents()
        {
            _bts.StateMachine.TransitionCompleted += BtsStateMachineTransitionCompleted;
        }

        /// <summary>
        /// The null checks let this run when the BTS or its state machine is missing. Removing a
        /// handler that is not attached has no effect for C# events, so calling this from both the
        /// Unreachable handler and OnDeactivate causes no double removal.
        /// </summary>
        private void RemoveEvents()
        {
            if ((_bts != null) && (_bts.StateMachine != null))
            {
                _bts.StateMachine.TransitionCompleted -= BtsStateMachineTransitionCompleted;
            }
        }

        /// <summary>
        /// Reads the free BTS pool, derives per-CPE maximums for the CPEs that share this device's
        /// type and level, builds the antenna mode list and copies the device's current values into
        /// the editable properties.
        /// </summary>
        protected virtual void InitFields()
        {
            Predicate<IMobilityDevice> myTypeAndLevel = a => a.MobilityType == _device.MobilityType && a.MobilityLevel == _device.MobilityLevel;

            _availableResourcesDl = _sector.Bts.NumOfResources.DownLink;
            _availableResourcesUl = _sector.Bts.NumOfResources.UpLink;
            // num counts every CPE in the sector with the same mobility type and level; it is the
            // divisor in the next two lines, so the formula needs at least one match.
            int num = _sector.Cpes.Where(a => myTypeAndLevel(a)).Count();
            // The per-CPE maximum is the free pool plus what the level already holds, spread
            // evenly. With 40 free, 20 per CPE and 3 CPEs this gives (40 + 20*3) / 3 = 33, because
            // integer division drops the remainder.
            MaxLevelResourcesDl = (_availableResourcesDl + (_device.NumOfResources.DownLink * num)) / num;
            MaxLevelResourcesUl = (_availableResourcesUl + (_device.NumOfResources.UpLink * num)) / num;
            // This must be set before the list is built, because
            // IsAntennaTxModeConfigurationSupported reads DesiredAntennaTxMode.
            DesiredAntennaTxMode = _device.Antenna.AntennaTxMode;
            var converter = new Converters.AntennaTxModeToStringConverter();
            // The resulting list order is Diversity, Sectorized, MIMO; Sectorized is always
            // present, and the other two appear only when configuration is supported.
            if (IsAntennaTxModeConfigurationSupported)
            {
                AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.eDiversity, null, null, null)); //address the index for diversity item.
            }
            AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.eSectorized, null, null, null)); //address the index for sectorized item.
            if (IsAntennaTxModeConfigurationSupported)
            {
                AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.eMimo, null, null, null)); //address the index for mimo item;
            }
            
            // The editable values start equal to the device values, so IsDirty is false right
            // after loading, except when a MIMO device mode is shown as Sectorized.
            RequiredLevelResourcesDl = _device.NumOfResources.DownLink;
            RequiredLevelResourcesUl = _device.NumOfResources.UpLink;
            LevelDelaySensitivity = ((ICpeRemote)_device).DelaySensitivity;
        }

        #region Set
        /// <summary>
        /// Collects the CPE ids for this level, asks the user to confirm when anything changed,
        /// then runs the set sequence. A Cancel answer returns before IsBusy is raised, so nothing
        /// is sent.
        /// </summary>
        private void SetDirtyValues()
        {
            Boolean includeServiceAttributeConfirmation = false;
            var cpesIds = _sector.GetMobilityCpeIds(_device.MobilityType, _device.MobilityLevel);
            if (DesiredAntennaTxMode != _device.Antenna.AntennaTxMode ||
                    RequiredLevelResourcesDl != _device.NumOfResources.DownLink ||
                    RequiredLevelResourcesUl != _device.NumOfResources.UpLink ||
                    LevelDelaySensitivity != _device.DelaySensitivity)
            {
                if (!WarningMessageRequest())
                {
                    return;
                }
            }
            IsBusy = true;

            // The antenna mode goes to all ids of the level in one attribute set, followed by a
            // single update request; includeServiceAttributeConfirmation records that the resource
            // step must wait for that request's result.
            if (DesiredAntennaTxMode != _device.Antenna.AntennaTxMode)
            {
                _bts.SetAttributeData(MibAttributes.AntennaAirTxMode, (Int32)DesiredAntennaTxMode, cpesIds);
                includeServiceAttributeConfirmation = true;
            }

            // Shared end step: clears IsBusy and closes the dialog after the last successful
            // request.
            Action finishedActionCallback = () =>
            {
                IsBusy = false;
                TryClose();
            };

            if (includeServiceAttributeConfirmation)
            {
                // On success, the resource values are compared with the device again inside the
                // callback, and then either the per-CPE resource update runs or the dialog
                // finishes straight away.
                _bts.SetDataRequest(BLConsts.eMPBLInterrupts.nmsiCMD_NMS_IM_HSU_UPDATE_CONFIGURATION, new ResultCallback<IUIResponse>((AsyncResponceEventArgs<IUIResponse> result) =>
                {
                    // A failed set closes the dialog and skips the resource update.
                    if (result == null || result.Error != null)
                    {
                        IsBusy = false;
                        Dialogs.ViewModels.MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, DisplayName,
                                                                        MessageBoxButton.OK, MessageBoxImage.Asterisk);

                        TryClose();
                        return;
                    }
        
                    if (RequiredLevelResourcesDl != _device.NumOfResources.DownLink ||
                        RequiredLevelResourcesUl != _device.NumOfResources.UpLink ||
                        LevelDelaySensitivity != _device.DelaySensitivity)
                    {
                        SetResources(cpesIds, finishedActionCallback);
                    }
                    else
                    {
                        finishedActionCallback.Invoke();
                    }
                }));
            }
            else
            {
                // Without an antenna change, the resources are sent directly when any of them
                // differs.
                if (RequiredLevelResourcesDl != _device.NumOfResources.DownLink || RequiredLevelResourcesUl != _device.NumOfResources.UpLink ||
                    LevelDelaySensitivity != _device.DelaySensitivity)
                {
                    SetResources(cpesIds, finishedActionCallback);
                }
            }
        }

        /// <summary>
        /// Builds a map from MIB attribute name to new value that holds only the changed items;
        /// delay sensitivity is sent as its enum's integer value. Example: if only downlink changed
        /// from 20 to 30, the map has the single entry HsuNumOfResourcesDl = 30.
        /// </summary>
        private void SetResources(List<int> cpeIds, Action finishedActionCallback)
        {
            var timeslotsAttributeUpdate = new Dictionary<string, Int32>();
            if (RequiredLevelResourcesDl != _device.NumOfResources.DownLink)
            {
                timeslotsAttributeUpdate.Add(MibAttributes.HsuNumOfResourcesDl, RequiredLevelResourcesDl);
            }
            if (RequiredLevelResourcesUl != _device.NumOfResources.UpLink)
            {
                timeslotsAttributeUpdate.Add(MibAttributes.HsuNumOfResourcesUl, RequiredLevelResourcesUl);
            }
            if (LevelDelaySensitivity != _device.DelaySensitivity)
            {
                timeslotsAttributeUpdate.Add(MibAttributes.HsuDelaySensitivity, (Int32)LevelDelaySensitivity);
            }
            SetTimeSlots(cpeIds, timeslotsAttributeUpdate, finishedActionCallback);
        }

        /// <summary>
        /// The message is the level-specific update text, a blank line and the continue prompt; the
        /// method returns true only when the user picks OK.
        /// </summary>
        private Boolean WarningMessageRequest()
        {
            StringBuilder message = new StringBuilder();
            message.Append(string.Format(GlobalResource.updateMobilityServiceParameters, _device.MobilityLevel));
            message.Append(Environment.NewLine + Environment.NewLine);
            message.Append(GlobalResource.genMsg_IF_CONTINUE);
            return Dialogs.ViewModels.MessageBoxViewModel.Show(message.ToString(), DisplayName,
                MessageBoxButton.OKCancel, MessageBoxImage.Asterisk) == MessageBoxResult.OK;
        }

        /// <summary>
        /// Handles the first id in cpeIds, then recurses on the rest, so each CPE gets its own
        /// attribute sets and update request in turn. The list is consumed in place: each success
        /// removes its id, so the caller's list ends empty. At least one id is required, because
        /// cpeIds[0] throws on an empty list.
        /// </summary>
        protected void SetTimeSlots(List<int> cpeIds, Dictionary<string, Int32> desiredTimeSlots, Action finishedCallback)
        {

            var currentCpeId = cpeIds[0];
            foreach (var tsAttrToSet in desiredTimeSlots.Keys)
            {
                _bts.SetAttributeData(tsAttrToSet, desiredTimeSlots[tsAttrToSet], currentCpeId);
            }
            // One update request is sent per CPE after all its attributes are set. A failure
            // clears IsBusy, shows the error on the UI thread and closes without touching the
            // remaining CPEs.
            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.nmsiCMD_NMS_IM_HSU_UPDATE_CONFIGURATION, new ResultCallback<IUIResponse>((AsyncResponceEventArgs<IUIResponse> result) =>
            {
                if (result == null || result.Error != null)
                {
                    IsBusy = false;
                    Dispatch.BeginOnUiThread(() =>
                        Dialogs.ViewModels.MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED,DisplayName,
                                                        MessageBoxButton.OK, MessageBoxImage.Asterisk));

                    TryClose(); //I think that we had better to finish.
                    return;
                }

                // Example: ids [5, 7, 9] give three requests, with a 500 ms one-shot timer before
                // the second and the third, about one second of waiting in total. The
                // System.Timers callback runs on a thread-pool thread; it stops and disposes its
                // timer, then continues with the remaining ids.
                cpeIds.RemoveAt(0);
                if (cpeIds.Count > 0)
                {
                    Timer delayTimer = new Timer(500);
                    delayTimer.Elapsed += (object obj, ElapsedEventArgs eh) =>
                    {
                        delayTimer.Stop();
                        delayTimer.Dispose();
                        SetTimeSlots(cpeIds, desiredTimeSlots, finishedCallback);
                    };
                    delayTimer.Start();
                }
                else
                {
                    // Runs once, after the last CPE succeeds.
                    finishedCallback.Invoke();
                }
            }));

        }

        #endregion

        #endregion
    }
}
