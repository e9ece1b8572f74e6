/*
 * Backs the automatic antenna realignment section of a device page. It holds the editable
 * realign-on-startup flag and, for base stations, the minimum time between realignments. It also
 * offers commands to disable startup alignment, configure realignment and align antenna beams. The
 * layout mode is chosen from the device type in the constructor and again in Init, and Init must
 * run before the other internal methods so the saved antenna snapshot is present. The page edits
 * minutes while the snapshot and device attributes hold seconds. FindDirtyAttributes compares the
 * page against the snapshot and can stage the changed values on the device, and
 * UpdateInitialValues then moves the snapshot to the current values.
 */
using System;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxCommonCS;
using System.Linq.Expressions;
using BraveRo.Dialogs.ViewModels;
using System.Windows;
using LogoFX.Infra;
using Caliburn.Micro;
using System.Windows.Input;

namespace PelveTro.Dialogs.ViewModels
{
    internal class AutomaticRealignmentPresenterViewModel : ObjectViewModel
    {
        #region private members

        /// <summary>
        /// Values written to the ReAlignmentOnStartup attribute: ENABLED when the checkbox is on
        /// and DISABLED otherwise, both when staging a save and when the disable command runs.
        /// </summary>
        private const int ALIGNMENT_ON_STARTUP_ENABLED = 2;
        private const int ALIGNMENT_ON_STARTUP_DISABLED = 1;
        private const int MIN_NUM_OF_TS_FOR_REALIGNMENT = 10;
        /// <summary>
        /// Interval bounds in minutes, exposed through MaxTimeBeweenRealignment and
        /// MinTimeBeweenRealignment; the device keeps the interval in seconds, hence
        /// NUMBER_OF_SECONDS_IN_MINUTE.
        /// </summary>
        private const int MAX_TIME_BETWEEN_REALIGNMENT_IN_MINUTES = 1440;
        private const int MIN_TIME_BETWEEN_REALIGNMENT_IN_MINUTES = 10;
        private const int NUMBER_OF_SECONDS_IN_MINUTE = 60;

        private readonly IDevice _device;
        private RealimentPresentationModes _presentationMode;
        private bool _isAlignmentOnStartupEnabled;
        /// <summary>
        /// Snapshot of the saved antenna settings, set only by Init. UpdateInitialValues,
        /// FindDirtyAttributes and DisableAlignmentOnStartup read or change it, so each of them
        /// needs Init to have run first.
        /// </summary>
        private IAntenna _initialValues;
        /// <summary>
        /// Held in minutes, while the device value behind it is in seconds.
        /// </summary>
        private int _timeBetweenReAlignment;
        private bool _isFeatureDisabledDueToLackOfTs;

        #endregion

        #region public properties

        /// <summary>
        /// Used as Parent name for message Box
        /// </summary>
        public String VisualParentName { get; set; }
        public int MaxTimeBeweenRealignment { get; set; }
        public int MinTimeBeweenRealignment { get; set; }
        public bool IsAlignmentOnStartupEnabled
        {
            get { return _isAlignmentOnStartupEnabled; }
            set
            {
                _isAlignmentOnStartupEnabled = value;
                NotifyOfPropertyChange(() => IsAlignmentOnStartupEnabled);
            }
        }

        public int TimeBetweenReAlignment
        {
            get { return _timeBetweenReAlignment; }
            set
            {
                _timeBetweenReAlignment = value;
                NotifyOfPropertyChange(() => TimeBetweenReAlignment);
            }
        }

        public bool IsFeatureDisabledDueToLackOfTs
        {
            get { return _isFeatureDisabledDueToLackOfTs; }
            set
            {
                _isFeatureDisabledDueToLackOfTs = value;
                NotifyOfPropertyChange(() => IsFeatureDisabledDueToLackOfTs);
            }
        }

        /// <summary>
        /// Auto realignment is enabled only if the ACS isn't enabled
        /// and the auto realignment feature should be disabled due to lack of ts as well
        /// </summary>
        public bool IsAutoRealignmentEnabled
        {
            // Either condition blocks the feature: ACS enabled on the base station, or the
            // too-few-time-slots flag.
            get
            {
                if (IsAcsEnabled)
                {
                    return false;
                }

                if (IsFeatureDisabledDueToLackOfTs)
                {
                    return false;
                }

                return true;
            }
        }

        public bool IsAcsEnabled
        {
            get
            {
                // The base station comes from the shared data access: the sector's for a remote
                // unit and the point-to-point layer's for a PTP unit. Any other device type leaves
                // it null, and the result is false.
                IBts bts = null;

                if (_device is ICpeRemote)
                {
                    bts = IoC.Get<IDataAccess>().Sector.Bts;
                }
                else if (_device is ICpePtp)
                {
                    bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
                }

                // ACS counts as enabled only when the channel manager is an IChannelManagerBts
                // that reports it.
                return bts != null && bts.ChannelManager is IChannelManagerBts && ((IChannelManagerBts)bts.ChannelManager).IsAcsEnabled;

            }
        }

        /// <summary>
        /// Returns true if the remote is currently registered to DB
        /// false if the remote is disabled
        /// </summary>
        public bool IsDeviceRegistered
        {
            get
            {
                //the method should make sense only in the Hsu context,
                //so return false if the device isn't an ICpe
                ICpe hsu = _device as ICpe;

                if (hsu == null)
                {
                    return false;
                }

                // Both REGISTERED and REREGISTERED count; any other link state yields false.
                return hsu.LinkState == BLConsts.eCpeStates.REGISTERED || hsu.LinkState == BLConsts.eCpeStates.REREGISTERED;
            }
        }

        public IDevice Device
        {
            get { return _device; }
        }

        public RealimentPresentationModes PresentationMode
        {
            get { return _presentationMode; }
            set
            {
                _presentationMode = value;
                NotifyOfPropertyChange(() => PresentationMode);
            }
        }

        public ICommand DisableAlignmentOnStartupCommand
        {
            get
            {
                // A new command is built on each read, and it is available only while the checkbox
                // value is on.
                return ActionCommand
                    .When(() => IsAlignmentOnStartupEnabled)
                    .Do(DisableAlignmentOnStartup);
            }
        } 

        public ICommand ConfigureAutomaticRealignmentCommand
        {
            get
            {
                // Guarded by IsConfigAutoReAlignmentAllowed, which also reads IsDeviceRegistered
                // and the device's access and support flags.
                return ActionCommand.When(IsConfigAutoReAlignmentAllowed).Do(ShowConfigureAutomaticRealignmentDialog);
            }
        }

        public ICommand AlignAntennaBeamsCommand
        {
            get
            {
                return ActionCommand.When(IsAlignAntennaBeamsAllowed).Do(ShowAlignAntennaBeamsDialog);
            }
        }

        #endregion

        #region C'tor

        /// <summary>
        /// The interval starts at the 10-minute minimum until Init loads the saved value. The mode
        /// is detected here so bindings have one before Init detects it again.
        /// </summary>
        public AutomaticRealignmentPresenterViewModel(IDevice device)
        {
            _device = device;

            MaxTimeBeweenRealignment = MAX_TIME_BETWEEN_REALIGNMENT_IN_MINUTES;
            MinTimeBeweenRealignment = MIN_TIME_BETWEEN_REALIGNMENT_IN_MINUTES;
            TimeBetweenReAlignment = MIN_TIME_BETWEEN_REALIGNMENT_IN_MINUTES;

            DetectPresentationMode();
        }

        #endregion

        #region public methods

        /// <summary>
        /// Checks IBts first, so an object that is both a base station and a terminal gets HbsSite.
        /// Remote and PTP terminals get HsuRemoteSite, and every other device gets HsuDirectSite.
        /// </summary>
        private void DetectPresentationMode()
        {
            if (_device is IBts)
            {
                PresentationMode = RealimentPresentationModes.HbsSite;
                return;
            }

            if (_device is ICpeRemote || _device is ICpePtp)
            {
                PresentationMode = RealimentPresentationModes.HsuRemoteSite;

                // get number of active TSs
                ICpeRemote cpeRemote = _device as ICpeRemote;
                if (cpeRemote != null)
                {
                    IsFeatureDisabledDueToLackOfTs = ((cpeRemote.LinkState == BLConsts.eCpeStates.REGISTERED
                                                  || cpeRemote.LinkState == BLConsts.eCpeStates.REREGISTERED) &&
                                                 (cpeRemote.NumOfResources.UpLink <= MIN_NUM_OF_TS_FOR_REALIGNMENT
                                                  || cpeRemote.NumOfResources.DownLink <= MIN_NUM_OF_TS_FOR_REALIGNMENT));

                    //hsu currently doesn't support the auto-reAlignment feature so disable the option
                    IsFeatureDisabledDueToLackOfTs = false;

                }
            }
            else
            {
                PresentationMode = RealimentPresentationModes.HsuDirectSite;
            }
        }

        /// <summary>
        /// Brings the snapshot in line with the current values so FindDirtyAttributes then reports
        /// clean. The interval is stored as minutes and multiplied in place, so 30 becomes 1800
        /// seconds. The startup flag is copied only when the feature is not blocked; in the
        /// remote-site layout it is also copied onto the device's own antenna object.
        /// </summary>
        internal void UpdateInitialValues()
        {
            if (PresentationMode == RealimentPresentationModes.HbsSite)
            {
                _initialValues.MinTimeBetwinReAlignment = TimeBetweenReAlignment;
                _initialValues.MinTimeBetwinReAlignment *= NUMBER_OF_SECONDS_IN_MINUTE;
            }
            if (!IsFeatureDisabledDueToLackOfTs)
            {
                _initialValues.IsReAlignmentOnStartupEnabled = IsAlignmentOnStartupEnabled;
                if (PresentationMode == RealimentPresentationModes.HsuRemoteSite)
                {
                    (((ICpe)_device).Antenna).IsReAlignmentOnStartupEnabled = IsAlignmentOnStartupEnabled;
                }
            }
        }

        /// <summary>
        /// Re-detects the mode, stores the snapshot and loads the editable values from it. The
        /// saved interval in seconds is divided by 60 with integer division and raised to at least
        /// 10 minutes: 3600 gives 60, and 300 gives 5, which becomes 10. The checkbox is forced off
        /// when the feature is blocked.
        /// </summary>
        internal void Init(IAntenna initialValues)
        {
            DetectPresentationMode();

            _initialValues = initialValues;
            if (PresentationMode == RealimentPresentationModes.HbsSite)
            {
                TimeBetweenReAlignment = Math.Max(_initialValues.MinTimeBetwinReAlignment / NUMBER_OF_SECONDS_IN_MINUTE,
                                                  MIN_TIME_BETWEEN_REALIGNMENT_IN_MINUTES);
            }
            IsAlignmentOnStartupEnabled = !IsFeatureDisabledDueToLackOfTs && _initialValues.IsReAlignmentOnStartupEnabled;
        }

        /// <summary>
        /// Reports dirtiness without staging any attribute on the device.
        /// </summary>
        internal bool IsPageDirty(bool isAddToQueueRequired)
        {
            return FindDirtyAttributes(false);
        }

        /// <summary>
        /// Compares each editable value with the snapshot and returns true if at least one differs.
        /// When isAddToQueueRequired is true, each changed value is staged with SetAttributeData;
        /// nothing is sent to the device here.
        /// </summary>
        internal bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            bool isDirty = false;

            //check if the ReAlignmentOnStartup Configuration supported
            //check if the 'Enable Align on startup' checkbox value was changed by the user
            if (!IsFeatureDisabledDueToLackOfTs &&
                IsAlignmentOnStartupEnabled != _initialValues.IsReAlignmentOnStartupEnabled)
            {
                // The new value is staged only on request; the dirty flag is set either way.
                if (isAddToQueueRequired)
                {
                    //set the new value
                    _device.SetAttributeData(MibAttributes.ReAlignmentOnStartup,
                                             IsAlignmentOnStartupEnabled
                                                 ? ALIGNMENT_ON_STARTUP_ENABLED
                                                 : ALIGNMENT_ON_STARTUP_DISABLED);
                }
                isDirty = true;
            }

            //check if the Min Time Between Re Alignment was changed
            if (PresentationMode == RealimentPresentationModes.HbsSite
                && TimeBetweenReAlignment != _initialValues.MinTimeBetwinReAlignment /
                   NUMBER_OF_SECONDS_IN_MINUTE)
            {
                // The comparison uses the snapshot's seconds divided by 60, so a saved 300 reads
                // as 5 and differs from the 10 that Init set. The staged value goes back in
                // seconds, so 45 minutes is written as 2700.
                if (isAddToQueueRequired)
                {
                    //set the new value
                    _device.SetAttributeData(MibAttributes.MinTimeBetweenReAlignment,
                                             TimeBetweenReAlignment * NUMBER_OF_SECONDS_IN_MINUTE);
                }
                isDirty = true;
            }

            return isDirty;
        }

        #endregion

        #region private methods

        /// <summary>
        /// Stages the disabled value, then sends the whole node configuration in one request. On
        /// success both the checkbox and the snapshot are cleared, so the page stays clean. On a
        /// null or failed response a message box parented by VisualParentName is shown, and local
        /// state is left as it was.
        /// </summary>
        private void DisableAlignmentOnStartup()
        {
            _device.SetAttributeData(MibAttributes.ReAlignmentOnStartup, ALIGNMENT_ON_STARTUP_DISABLED);

            // apply the change
            _device.SetDataRequest(
                BLConsts.eMPBLInterrupts.SET_ALL_NODE_CFG_DATA_REQ,
                res =>
                {
                    if (res == null || res.Error != null)
                    {
                        MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg,
                                                 VisualParentName, MessageBoxButton.OK);
                        return;
                    }

                    //set the local properies to disabled values
                    IsAlignmentOnStartupEnabled = false;
                    _initialValues.IsReAlignmentOnStartupEnabled = false;
                });
        }

        /// <summary>
        /// Opens the beam alignment dialog modally through the window manager; a device that is not
        /// an ICpe only writes an error to the log.
        /// </summary>
        private void ShowAlignAntennaBeamsDialog()
        {
            var cpe = _device as ICpe;
            if (cpe == null)
            {
                ErrorLogger.AddToLog("ERROR::AutomaticRealignmentPresenterViewModel.ShowAlignAntennaBeamsDialog - Invalid access, device type ICpe is required");
                return;
            }

            var model = new AlignAntennaBeamsViewModel(cpe);
            IoC.Get<IWindowManager>().ShowDialog(model);
        }

        /// <summary>
        /// Same guard as the beam dialog, then opens the configuration dialog for the terminal's
        /// CpeId.
        /// </summary>
        private void ShowConfigureAutomaticRealignmentDialog()
        {
            var cpe = _device as ICpe;
            if (cpe == null)
            {
                ErrorLogger.AddToLog("ERROR::AutomaticRealignmentPresenterViewModel.ShowConfigureAutomaticRealignmentDialog - Invalid access, device type ICpe is required");
                return;
            }

            var model = new AutomatiAntennaAlignmentConfigViewModel(cpe.CpeId);

            IoC.Get<IWindowManager>().ShowDialog(model);
        }

        /// <summary>
        /// All four must hold: the device is accessible, auto realignment is supported, the feature
        /// is not blocked for lack of time slots, and the terminal is registered.
        /// </summary>
        public bool IsConfigAutoReAlignmentAllowed()
        {
            return _device.IsAccessible && _device.Support.AutoReAlignmentSupported && !IsFeatureDisabledDueToLackOfTs && IsDeviceRegistered;
        }

        private bool IsAlignAntennaBeamsAllowed()
        {
            // Allowed for any terminal unless its link state is UNREGISTERED; devices that are not
            // terminals are refused.
            return _device is ICpe && ((ICpe)_device).LinkState != BLConsts.eCpeStates.UNREGISTERED;
        }

        #endregion
    }
}
