/*
 * Backs the dialogs that register an HSU or update its service against the current sector, and
 * serves as the base for concrete dialogs. The constructor reads the sector from IoC and copies
 * the unit's name and location. It also snapshots other units' names for duplicate checks,
 * prepares an evaluation timer, seeds the MIR editor and builds the antenna mode choices. On
 * activation the subclass refreshes its resource data and the dialog subscribes to both devices'
 * state machines. On deactivation any running evaluation is stopped, then Dispose unsubscribes,
 * stops the timer and drops both device references. Evaluation start and stop are sent as
 * operation commands through DeviceMonitorViewModelBase.SetOperation, and name and location checks
 * reach the view through IDataErrorInfo.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Timers;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Converters;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
	#region RegisterCpeBase
    /// <summary>
    /// Base view model for the HSU registration and service update dialogs
    /// </summary>
    public abstract class RegisterCpeBase : Screen, IDataErrorInfo
    {
        #region Fields

        /// <summary>
        /// The timer interval is in milliseconds, so an EVALUATION command is re-sent every 20
        /// seconds while the timer runs.
        /// </summary>
        protected const double EVAL_ORDER_INTERVAL = 20000d;
        protected const string WINDOW_NAME_REGISTER = "HSU Registration";
        protected const string WINDOW_NAME_UPDATE = "Update Service";
        protected const int OLD_MAX_CPE_NAME_LENGTH = 30;
        protected const int NEW_MAX_CPE_NAME_LENGTH = 60;
        private const int KILO_MEGA_RATIO = 1000;

        protected ICpeRemote m_cpe;
        protected IBtsSector m_bts;
        /// <summary>
        /// Names of other units in the sector that CpeName must not duplicate. It is filled once in
        /// the constructor and cleared in Dispose.
        /// </summary>
        protected List<string> m_cpeNamesList;
        protected bool m_isBusy;
        /// <summary>
        /// Backs IsEnabledDueToEvaluationInProcess. It is a separate flag from
        /// m_isEvaluationInProcess, which backs IsEvaluationInProcess.
        /// </summary>
        protected bool m_evaluationInProcess;
        protected bool m_beginValidation;
        protected bool m_isEvaluationInProcess;
        protected bool m_evalTableVisibility;
        protected string m_evalButtonTollTip;
        /// <summary>
        /// This System.Timers.Timer raises Elapsed on a thread-pool thread, so SetEvaluation runs
        /// off the UI thread.
        /// </summary>
        protected Timer m_evalTimer;
        protected string _geoLocation;
        private GlobalConsts.eAntennaTxMode _desiredAntennaTxMode;
        protected LinkQualityDetectionHsuConfigViewModel _linkQualityDetection;
        protected bool m_registrationEnabled = true;
        protected bool m_evaluationEnabled = true;

        #endregion

        #region Ctor

		/// <summary>
		/// Class constructor
		/// </summary>
		protected RegisterCpeBase(ICpeRemote cpe)
        {
            m_cpe = cpe;
            // m_bts must be set before the calls below, because CreateCpeNamesList does not need
            // it but UpdateAntennaMode and the support checks read it.
            m_bts = IoC.Get<IDataAccess>().Sector.Bts;
            CpeName = m_cpe.Name;
            Location = cpe.Location;
            IsEvaluationEnabled = true;
            EvalTableVisibility = false;
            // The timer is only created here. It does not run until StartEvaluationCycle is
            // called.
            CreateCpeNamesList();
            InitTimers();

            IEthernetCpe ethernet = (IEthernetCpe)cpe.Ethernet;
            IBtsSector bts = IoC.Get<IDataAccess>().Sector.Bts;
            // Both MIR limits are 250 when the sector reports Mir250Supported and 100 otherwise.
            double maxMirDownLink = bts.Support.Mir250Supported ? 250d : 100d;
            double maxMirUpLink = bts.Support.Mir250Supported ? 250d : 100d;
            // Stored MIR values are divided by 1000 for display, so a stored 50000 shows as 50.
            MaximumInformationRate = new MaximumInformationRateViewModel(cpe)
            {
                IsExpanderExpanded = false,
                CurrentMIRDownLink = ethernet.MIRDownLink / 1000d,
                CurrentMIRUpLink = ethernet.MIRUpLink / 1000d,
                IsMIRConfigurationEnabled = true,
                MaxMIRDownLink = maxMirDownLink,
                MaxMIRUpLink = maxMirUpLink
            };

            AntennaTxModeToStringConverter converter = new AntennaTxModeToStringConverter();
            AntennaTxModes = new List<string>();
            // The desired antenna mode is seeded from the unit only when both devices support
            // VLAN. Otherwise the field keeps its default enum value, which also feeds
            // IsAntennaTxModeConfigurationSupported below.
            if (m_bts.Support.VlanSuppoted && m_cpe.Support.VlanSuppoted)
            {
                UpdateAntennaMode();
            }
            // The choice list is built in order. DIVERSITY is added only when configuration is
            // supported, MIMO is always added, and AUTO is added only when both auto-select and
            // configuration are supported.
            if (IsAntennaTxModeConfigurationSupported)
            {
                AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.DIVERSITY, null, null, null));
            }
            AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.MIMO, null, null, null));
            if (IsAutoAntennaTxModeSupported && IsAntennaTxModeConfigurationSupported)
            {
                AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.AUTO, null, null, null));
            }
        }

        #endregion

        #region Abstract Members

        /// <summary>
        /// These are supplied by each dialog. SetEvalCallback receives the result of every
        /// timer-driven EVALUATION command, and UpdateResourcesData runs on each activation.
        /// </summary>
        protected abstract void UpdateResourcesData();
        protected abstract void SetEvalCallback(AsyncResponceEventArgs<IUIResponse> e);
        protected abstract void CalculateLastEfficientValue();
        public abstract void Evaluate();
        public abstract void Register();
        public abstract ICommand RegisterCommand { get; }

        #endregion

        #region Properties

        public bool IsBusy
        {
            get { return m_isBusy; }
            set
            {
                m_isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        public virtual bool IsRegistrationEnabled
        {
            get { return m_registrationEnabled; }
            set
            {
                m_registrationEnabled = value;
                NotifyOfPropertyChange(() => IsRegistrationEnabled);
            }
        }

        public virtual bool IsEvaluationEnabled
        {
            get { return m_evaluationEnabled; }
            set
            {
                m_evaluationEnabled = value;
                NotifyOfPropertyChange(() => IsEvaluationEnabled);
            }
        }

        public bool IsEvaluationInProcess
        {
            get { return m_isEvaluationInProcess; }
            set
            {
                m_isEvaluationInProcess = value;
                NotifyOfPropertyChange(() => IsEvaluationInProcess);
            }
        }

        /// <summary>
        /// This is false for the registration window. Otherwise it requires both the sector's
        /// support flag and its link quality detection object to report support.
        /// </summary>
        public virtual bool IsLinkQualityDetectionSupported
        {
            get
            {
                if (IsRegisterWindow)
                {
                    return false;
                }
                if (!m_bts.Support.LinkQualityDetectionSupported)
                {
                    return false;
                }
                if (!m_bts.LinkQualityDetection.IsSupported)
                {
                    return false;
                }
                return true;
            }
        }

        public LinkQualityDetectionHsuConfigViewModel LinkQualityDetection
        {
            get { return _linkQualityDetection; }
        }

        public bool IsEnabledDueToEvaluationInProcess
        {
            get { return m_evaluationInProcess; }
            set
            {
                m_evaluationInProcess = value;
                NotifyOfPropertyChange(() => IsEnabledDueToEvaluationInProcess);
            }
        }

        /// <summary>
        /// It runs the same checks as the indexer, but it ignores ValidationEnabled and discards
        /// the error text. It returns true on the first failing check.
        /// </summary>
        public virtual bool IsErrorOnPage
        {
            get
            {
                string error = string.Empty;
                if (!UiHelper.SiteNameValidation(CpeName, m_cpeNamesList, ref error))
                {
                    return true;
                }
                if (!UiHelper.TxtBoxRestrictedSymbolsValidation(CpeName, ref error, null))
                {
                    return true;
                }
                if (!UiHelper.TxtBoxValidation(Location, out error))
                {
                    return true;
                }
                if (!UiHelper.TxtBoxRestrictedSymbolsValidation(Location, ref error, null))
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Turning validation on raises change notifications for CpeName and Location, so bound
        /// views re-query the indexer and show errors at once. Turning it off raises nothing.
        /// </summary>
        public virtual bool ValidationEnabled
        {
            get { return m_beginValidation; }
            set
            {
                m_beginValidation = value;
                if (m_beginValidation)
                {
                    NotifyOfPropertyChange(() => CpeName);
                    NotifyOfPropertyChange(() => Location);
                }
            }
        }

        public bool EvalTableVisibility
        {
            get { return m_evalTableVisibility; }
            set
            {
                m_evalTableVisibility = value;
                NotifyOfPropertyChange(() => EvalTableVisibility);
            }
        }

        public string EvaluateButtonToolTip
        {
            get { return m_evalButtonTollTip; }
            private set
            {
                m_evalButtonTollTip = value;
                NotifyOfPropertyChange(() => EvaluateButtonToolTip);
            }
        }

        public string CpeName { get; set; }

        /// <summary>
        /// The limit is 60 characters when the unit supports long names and 30 otherwise.
        /// </summary>
        public int MaxCpeNameLength
        {
            get
            {
                if (m_cpe.Support.HsuLongNameSupported)
                {
                    return NEW_MAX_CPE_NAME_LENGTH;
                }
                return OLD_MAX_CPE_NAME_LENGTH;
            }
        }

        public string Location { get; set; }

        /// <summary>
        /// For the update window, reading this also sets DisplayName to include the unit's IP
        /// address.
        /// </summary>
        public string AcceptButtonText
        {
            get
            {
                if (IsRegisterWindow)
                {
                    return "Register";
                }
                DisplayName = "Update Service - " + m_cpe.IpParams.IPAddress;
                return GlobalResource.genTxt_btnOk;
            }
        }

        public bool IsRegisterWindow { get; protected set; }

        /// <summary>
        /// It is true only when both devices support VLAN and both have DUAL antennas.
        /// </summary>
        public bool AntennaModeVisibility
        {
            get
            {
                return m_bts.Support.VlanSuppoted && m_cpe.Support.VlanSuppoted &&
                       m_bts.Antenna.AntennaType == GlobalConsts.eAntennaType.DUAL &&
                       m_cpe.Antenna.AntennaType == GlobalConsts.eAntennaType.DUAL;
            }
        }

        public GlobalConsts.eAntennaTxMode DesiredAntennaTxMode
        {
            // While configuration is disabled, a stored AUTO is reported as MIMO. This also
            // affects GetAntennaTxMode.
            get
            {
                if (IsAntennaTxModeConfigurationDisabled && _desiredAntennaTxMode == GlobalConsts.eAntennaTxMode.AUTO)
                {
                    return GlobalConsts.eAntennaTxMode.MIMO;
                }
                return _desiredAntennaTxMode;
            }
            set
            {
                // The comparison uses the raw field rather than the getter, so setting MIMO over a
                // stored AUTO still counts as a change.
                if (_desiredAntennaTxMode == value)
                {
                    return;
                }
                _desiredAntennaTxMode = value;
                NotifyOfPropertyChange(() => DesiredAntennaTxMode);
                // A real change re-evaluates registration or stops a running evaluation, but only
                // when the antenna mode selector is visible.
                if (AntennaModeVisibility)
                {
                    AntennaModeChanged();
                }
            }
        }

        public bool CoordinatesVisiblity
        {
            get { return m_bts.Support.GeoInformationSupported; }
        }

        public MaximumInformationRateViewModel MaximumInformationRate { get; private set; }

        public List<string> AntennaTxModes { get; set; }

        public bool IsAutoAntennaTxModeSupported
        {
            get { return m_bts.Support.AntennaAutoSelectSupported && m_cpe.Support.AntennaAutoSelectSupported; }
        }

        public bool IsDiversityAntennaTxModeSupported
        {
            // This is false for one specific frequency band identifier, which is compared through
            // its string form.
            get { return !m_bts.Antenna.FrequencyBandId.ToString().Equals("350102"); }
        }

        public bool IsAntennaTxModeConfigurationSupported
        {
            // A unit already set to DIVERSITY keeps that entry in AntennaTxModes even on the
            // excluded band.
            get { return IsDiversityAntennaTxModeSupported || DesiredAntennaTxMode == GlobalConsts.eAntennaTxMode.DIVERSITY; }
        }

        public bool IsAntennaTxModeConfigurationDisabled
        {
            get { return !IsDiversityAntennaTxModeSupported; }
        }

        #endregion

        #region Commands

        public ICommand EvaluateCommand
        {
            get
            {
                // A new command is built on each read. It re-queries its enabled state whenever
                // IsEvaluationEnabled raises a change.
                return ActionCommand
                    .When(() => IsEvaluationEnabled)
                    .Do(Evaluate)
                    .RequeryOnPropertyChanged(this, "IsEvaluationEnabled");
            }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(TryClose); }
        }

        public ICommand ChangeCoordinatesCommand
        {
            get
            {
                // Coordinates can be edited only while the unit's GPS is disabled. The dialog's
                // callback stores the chosen location string in _geoLocation.
                return ActionCommand
                    .When(() => m_cpe != null && m_cpe.GeoInformation.GpsState == GpsStates.Disabled)
                    .Do(() => IoC.Get<IWindowManager>().ShowDialog(
                        new CoordinatesViewModel(m_cpe, false, location => { _geoLocation = location; }), null));
            }
        }

        #endregion

        #region Screen Overrides

        protected override void OnViewLoaded(object view)
        {
            // This title may later be replaced for the update window when AcceptButtonText is
            // read.
            DisplayName = "HSU Registration - " + m_cpe.Product.SerialNumber;
            IsEnabledDueToEvaluationInProcess = true;
        }

        protected override void OnActivate()
        {
            // Resource data is refreshed before events are subscribed. The evaluation table is
            // shown on activation only for the update window.
            UpdateResourcesData();
            if (!IsRegisterWindow)
            {
                EvalTableVisibility = true;
            }
            AddEvents();
            base.OnActivate();
        }

        protected override void OnDeactivate(bool close)
        {
            // A failing stop command is only logged, so Dispose and the base deactivation still
            // run.
            try
            {
                if (IsEvaluationInProcess)
                {
                    SetStopEvaluation(null);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            // After Dispose, m_cpe and m_bts are null, so members that read them must not run
            // after deactivation.
            Dispose();
            base.OnDeactivate(close);
        }

        #endregion

        #region Protected Methods

        protected void EvalTimerElapsedHandler(object sender, ElapsedEventArgs e)
        {
            SetEvaluation();
        }

        protected void ResourcesDataValueChanged(int value)
        {
            // While the unit's current antenna mode differs from the desired one, registration is
            // left as it is. A positive value enables it only when no evaluation is running, and
            // this method never disables it.
            if (AntennaModeVisibility && m_cpe.Antenna.AntennaTxMode != DesiredAntennaTxMode)
            {
                return;
            }
            if (value > 0 && !IsEvaluationInProcess)
            {
                IsRegistrationEnabled = true;
            }
        }

        protected void UpdateParametersCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // A null response or one carrying an error shows the failure message and keeps the
            // dialog open.
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, DisplayName, MessageBoxButton.OK, MessageBoxImage.Asterisk, false, null);
                return;
            }
            // On success the link quality settings, where the dialog has them, are refreshed
            // before the dialog closes. On failure the dialog stays open so the user can retry.
            _linkQualityDetection?.UpdateData();
            TryClose();
        }

        protected void SetRegisterCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, DisplayName, MessageBoxButton.OK, MessageBoxImage.Asterisk, false, null);
                return;
            }
            // After a successful registration, the sub-project cookie is reset to NONE on the unit
            // if it can still be reached, and then the dialog closes.
            if (m_cpe != null && m_cpe.IsAccessible)
            {
                m_cpe.UpdateCookieValue(GlobalConsts.eGeneralCookie5K.SUB_PROJECT_TYPE, GlobalConsts.SubProjectTypes.NONE);
            }
            TryClose();
        }

        protected void UpdateAntennaMode()
        {
            if (AntennaModeVisibility)
            {
                // When the selector is visible, an UNKNOWN mode on the unit becomes AUTO if
                // auto-select is supported and MIMO otherwise. When the selector is hidden, the
                // unit's mode is copied as is, including UNKNOWN.
                if (IsAutoAntennaTxModeSupported)
                {
                    DesiredAntennaTxMode = m_cpe.Antenna.AntennaTxMode == GlobalConsts.eAntennaTxMode.UNKNOWN
                        ? GlobalConsts.eAntennaTxMode.AUTO
                        : m_cpe.Antenna.AntennaTxMode;
                }
                else
                {
                    DesiredAntennaTxMode = m_cpe.Antenna.AntennaTxMode == GlobalConsts.eAntennaTxMode.UNKNOWN
                        ? GlobalConsts.eAntennaTxMode.MIMO
                        : m_cpe.Antenna.AntennaTxMode;
                }
            }
            else
            {
                DesiredAntennaTxMode = m_cpe.Antenna.AntennaTxMode;
            }
            // Both notifications are raised even when the setter saw no change, so the view always
            // refreshes after seeding.
            NotifyOfPropertyChange(() => AntennaModeVisibility);
            NotifyOfPropertyChange(() => DesiredAntennaTxMode);
        }

        protected void SetStopEvaluation(ResultCallback<IUIResponse> callback = null)
        {
            // Without a callback the stop result is not handled. A missing MAC address is sent as
            // an empty string.
            DeviceMonitorViewModelBase.SetOperation(m_bts, callback, new BLConsts.CpeOperationCmd
            {
                Operation = GlobalConsts.CpeOperation.STOP_EVALUATION,
                MacAddress = m_cpe.Product.MacAddress ?? string.Empty,
                Parameter = 2,
                AntTxMode = GetAntennaTxMode()
            });
        }

        protected void SetEvaluation()
        {
            DeviceMonitorViewModelBase.SetOperation(m_bts, new ResultCallback<IUIResponse>(SetEvalCallback), new BLConsts.CpeOperationCmd
            {
                Operation = GlobalConsts.CpeOperation.EVALUATION,
                MacAddress = m_cpe.Product.MacAddress ?? string.Empty,
                Parameter = 1,
                AntTxMode = GetAntennaTxMode()
            });
        }

        protected void StartEvaluationCycle()
        {
            if (m_evalTimer != null && !m_evalTimer.Enabled)
            {
                m_evalTimer.Start();
            }
        }

        protected virtual void RemoveTimers()
        {
            if (m_evalTimer != null)
            {
                m_evalTimer.Stop();
                m_evalTimer.Elapsed -= EvalTimerElapsedHandler;
                m_evalTimer = null;
            }
        }

        protected virtual void AntennaModeChanged()
        {
            // Changing the mode during an evaluation only stops it and leaves registration
            // untouched. Otherwise registration is enabled only when the unit already runs the
            // desired mode.
            if (IsEvaluationInProcess)
            {
                SetStopEvaluation(null);
                return;
            }
            if (m_cpe.Antenna.AntennaTxMode != DesiredAntennaTxMode)
            {
                IsRegistrationEnabled = false;
                return;
            }
            IsRegistrationEnabled = true;
        }

        protected void ShowWarningForImproperTtl(int numberOfTs, DSDirection dsDirection)
        {
            // The numberOfTs check also keeps the threshold division below from dividing by zero.
            if (!m_bts.Support.TtlSupported || numberOfTs <= 0 || m_cpe.Qos == null)
            {
                return;
            }

            bool showWarning = false;
            string directionText = string.Empty;
            double rfd = m_bts.TxRxRate.Rfd / 1000d;
            // Worked example: with Rfd 5000, rfd becomes 5.0, and with 4 time slots the threshold
            // is (int)(5.0*80/4) = 100. Any entry with a TTL from 1 to 99 then triggers the
            // warning.
            int comuptedMinTtlThreshold = (int)(rfd * 80d / numberOfTs);

            switch (dsDirection)
            {
                case DSDirection.Uplink:
                    // A TTL of 0 is never flagged. Only the requested direction is checked, and
                    // other DSDirection values produce no warning.
                    if (m_cpe.Qos.QosUpData.Any(data => data.Ttl > 0 && data.Ttl < comuptedMinTtlThreshold))
                    {
                        directionText = "Uplink";
                        showWarning = true;
                    }
                    break;
                case DSDirection.Downlink:
                    if (m_cpe.Qos.QosDownData.Any(data => data.Ttl > 0 && data.Ttl < comuptedMinTtlThreshold))
                    {
                        directionText = "Downlink";
                        showWarning = true;
                    }
                    break;
            }

            if (showWarning)
            {
                MessageBoxViewModel.Show(string.Format(GlobalResource.qosImproperTtlwarningForBadTs, directionText), "Improper TTL configuration", MessageBoxButton.OK, MessageBoxImage.Exclamation, false, null);
            }
        }

        protected int GetAntennaTxMode()
        {
            // An explicit desired mode is sent as its enum value, after the AUTO-to-MIMO mapping
            // in the getter. UNKNOWN falls back to 2 when neither device has a SINGLE antenna and
            // to 3 otherwise.
            if (DesiredAntennaTxMode != GlobalConsts.eAntennaTxMode.UNKNOWN)
            {
                return (int)DesiredAntennaTxMode;
            }
            if (m_cpe.Antenna.AntennaType != GlobalConsts.eAntennaType.SINGLE &&
                m_bts.Antenna.AntennaType != GlobalConsts.eAntennaType.SINGLE)
            {
                return 2;
            }
            return 3;
        }

        protected virtual void Dispose()
        {
            // Events are removed and the timer is stopped before the references are nulled,
            // because both steps need m_cpe, m_bts and the timer.
            RemoveEvents();
            RemoveTimers();
            if (m_cpeNamesList != null)
            {
                m_cpeNamesList.Clear();
            }
            m_cpe = null;
            m_bts = null;
        }

        #endregion

        #region Private Methods

        private void CpeStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            CpeRemoteEventID eventId = (CpeRemoteEventID)e.EventID;
            // Unsubscribing first keeps later transitions from queuing more messages. The message
            // and the close are posted to the UI thread through Dispatch.BeginOnUiThread.
            if (eventId == CpeRemoteEventID.DISCONNECTED)
            {
                RemoveEvents();
                Dispatch.BeginOnUiThread(() =>
                {
                    MessageBoxViewModel.Show(GlobalResource.genMsgLinkDisconnectionDetected + Environment.NewLine + GlobalResource.DialogWillBeClosed, DisplayName, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                    TryClose();
                });
            }
        }

        private void BtsStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            BtsEventID eventId = (BtsEventID)e.EventID;
            // This matches the unit handler above, but it reacts to the sector itself
            // disconnecting.
            if (eventId == BtsEventID.DISCONNECTED)
            {
                RemoveEvents();
                Dispatch.BeginOnUiThread(() =>
                {
                    MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine + GlobalResource.DialogWillBeClosed, DisplayName, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                    TryClose();
                });
            }
        }

        private void CreateCpeNamesList()
        {
            // The sector's units are copied into a new list, so the loop reads a fixed snapshot.
            List<IDevice> cpes = new List<IDevice>(IoC.Get<IDataAccess>().Sector.Cpes);
            m_cpeNamesList = new List<string>();
            // With no own name the list stays empty, so duplicate-name checks find nothing.
            if (m_cpe.Name == null)
            {
                return;
            }
            for (int i = 0; i < cpes.Count; i++)
            {
                // Other units' default name "Name" is not collected. The HSU's own name
                // is skipped, so keeping it unchanged does not count as a duplicate; an identical
                // name on another unit is skipped too.
                if (!string.IsNullOrEmpty(cpes[i].Name) && !cpes[i].Name.Equals("Name") && !m_cpe.Name.Equals(cpes[i].Name))
                {
                    m_cpeNamesList.Add(cpes[i].Name);
                }
            }
        }

        private void InitTimers()
        {
            m_evalTimer = new Timer(EVAL_ORDER_INTERVAL);
            // RemoveTimers detaches this handler, so each subscription here needs a matching
            // removal.
            m_evalTimer.Elapsed += EvalTimerElapsedHandler;
        }

        private void AddEvents()
        {
            m_cpe.StateMachine.TransitionCompleted += CpeStateMachineTransitionCompleted;
            m_bts.StateMachine.TransitionCompleted += BtsStateMachineTransitionCompleted;
        }

        private void RemoveEvents()
        {
            // The null checks let this run after a disconnect handler has already removed the
            // events, or after Dispose has cleared the references.
            if (m_cpe != null && m_cpe.StateMachine != null)
            {
                m_cpe.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
            }
            if (m_bts != null && m_bts.StateMachine != null)
            {
                m_bts.StateMachine.TransitionCompleted -= BtsStateMachineTransitionCompleted;
            }
        }

        #endregion

        #region IDataErrorInfo

        public string Error
        {
            // No object-level error is reported; all errors come from the per-property indexer.
            get { return string.Empty; }
        }

        public string this[string columnName]
        {
            get
            {
                // No errors are shown until ValidationEnabled is turned on, so an untouched form
                // is not flagged at first display.
                if (!ValidationEnabled)
                {
                    return string.Empty;
                }
                string error = string.Empty;
                switch (columnName)
                {
                    case "CpeName":
                        // The restricted-symbol check runs only when the name check passes, so the
                        // first failing check's message is returned. Columns other than the two
                        // handled here always return an empty string.
                        if (UiHelper.SiteNameValidation(CpeName, m_cpeNamesList, ref error))
                        {
                            UiHelper.TxtBoxRestrictedSymbolsValidation(CpeName, ref error, null);
                        }
                        break;
                    case "Location":
                        if (UiHelper.TxtBoxValidation(Location, out error))
                        {
                            UiHelper.TxtBoxRestrictedSymbolsValidation(Location, ref error, null);
                        }
                        break;
                }
                return error;
            }
        }

        #endregion
    }

	#endregion
}
