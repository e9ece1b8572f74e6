/*
 * View model for a transmit and antenna settings page. It holds the editable feeder loss, antenna
 * gain, desired Tx power, antenna type, connection type and Tx mode, and recomputes the displayed
 * EIRP and its colour whenever one of the power inputs changes. Setting InitialValues stores the
 * snapshot in the base class and copies it into the view properties through InitPageFields.
 * FindDirtyAttributes compares the current values with that snapshot and, when asked, queues
 * attribute writes on the device and on the base station; SetDirtyAttributes then sends them in
 * order. A PropertyChanged subscription on the device antenna, added in the constructor and
 * removed on deactivation, refreshes the EIRP when the antenna's current Tx power changes.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq.Expressions;
using System.Windows.Media;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Converters;
using ICpe = WmuxDALIntefaces.ICpe;

#endregion

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Page model for the Tx and antenna settings; the base class supplies m_device,
    /// m_initialValues and the dirty and validation plumbing that the overrides here extend.
    /// </summary>
    internal class TxAntennaViewModel : TxAntennaPageBase
    {
        #region Fileds

        /// <summary>
        /// Feeder loss in tenths of the displayed unit: UpdateEirpValue divides it by 10, so 35
        /// counts as 3.5.
        /// </summary>
        private int m_currentFeederLoss;
        /// <summary>
        /// Antenna gain in tenths, scaled by 10 the same way as the feeder loss.
        /// </summary>
        private int m_currentAntennaGain;
        private SolidColorBrush m_currentEirpCollor;
        private bool m_eirpErroVisibility;
        private int m_desiredTxPower;
        private int m_maxTxPower;
        private GlobalConsts.eAntennaTxMode _desiredAntennaTxMode;
        private GlobalConsts.eAntennaType m_antennaType;

 
        private string m_currentEirp;
        private readonly List<string> _antennaTypes;

        private bool _isReAlignmentOnStartupEnabled;
        private bool _showInstallerOnlyTooltip;
        private int _frequencyBandId;
        private bool _isAntennaAttached;
        /// <summary>
        /// Starts at the enum value -1, so the first real connection type that InitPageFields
        /// assigns passes the equality check in the AntennaConnectionType setter and raises its
        /// notifications.
        /// </summary>
        private GlobalConsts.eAntennaConnectionType m_antennaConnectionType = (GlobalConsts.eAntennaConnectionType)(-1);

        /// <summary>
        /// UpdateEirpValue caps the EIRP only for a base station sector whose MaxNumOfLinks is
        /// greater than this value.
        /// </summary>
        protected const int MAX_NUMBER_OF_LINKS_FOR_EIRP_LIMITATION = 4;
        /// <summary>
        /// Upper bound for the feeder loss in tenths, so 200 is 20.0; InitPageFields publishes it
        /// as MaxCableLossView.
        /// </summary>
        protected const int MAX_FEEDER_LOSS = 200;
        protected const int MIN_FEEDER_LOSS = 0;
        /// <summary>
        /// Set by FindDirtyAttributes when the Tx mode differs from the snapshot. It is cleared
        /// only by SetDirtyAttributes and UpdateBtsInitialValues, and FindDirtyAttributes itself
        /// never resets it.
        /// </summary>
        protected bool _isBtsDataDirty;
        /// <summary>
        /// True when a unit attribute differs from the snapshot; FindDirtyAttributes recomputes it
        /// from false on every call.
        /// </summary>
        protected bool _isDataDirty;

        #endregion

        #region Fields

        /// <summary>
        /// Calls FindDirtyAttributes without queueing, so each read also recomputes _isDataDirty
        /// and can set _isBtsDataDirty.
        /// </summary>
        internal override bool IsPageDirty
        {
            get { return FindDirtyAttributes(); }
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                // An EIRP error counts only while the desired power has been edited away from its
                // initial value; an error shown for the unchanged power does not block the page.
                if (EirpShowErrorTooltip && m_desiredTxPower != m_initialValues.DesiredTxPower)
                    return true;

                m_isErrorOnPage = false;
                return m_isErrorOnPage;
            }
        }

        /// <summary>
        /// The setter re-notifies the three numeric inputs so that bound validation is evaluated
        /// again.
        /// </summary>
        internal override bool ValidationEnabled
        {
            get { return m_beginValidation; }
            set
            {
                m_beginValidation = value;

                NotifyOfPropertyChange(() => AntennaGainView);
                NotifyOfPropertyChange(() => FeederLossView);
                NotifyOfPropertyChange(() => RequiredTxPowerView);
            }
        }

        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // The base setter must run first because InitPageFields reads m_initialValues.
                base.InitialValues = value;
                
                InitPageFields();
            }
        }

        public DualAntennaModeSelectionViewModel DualAntennaWorkingMode { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [eirp show error tooltip].
        /// </summary>
        /// <value>
        /// 	<c>true</c> if [eirp show error tooltip]; otherwise, <c>false</c>.
        /// </value>
        public bool EirpShowErrorTooltip
        {
            get { return m_eirpErroVisibility; }
            set
            {
                m_eirpErroVisibility = value;
                NotifyOfPropertyChange(() => EirpShowErrorTooltip);
                
            }
        }

        public SolidColorBrush EirpColor
        {
            get { return m_currentEirpCollor; }
            set
            {
                m_currentEirpCollor = value;
                NotifyOfPropertyChange(() => EirpColor);
            }
        }

        /// <summary>
        /// UpdateEirpValue runs before the notification, so the EIRP text and colour are already
        /// current when the binding refreshes.
        /// </summary>
        public int AntennaGainView
        {
            get { return m_currentAntennaGain; }
            set
            {
                m_currentAntennaGain = value;
                UpdateEirpValue();
                NotifyOfPropertyChange(() => AntennaGainView);
            }
        }

        public int MaxAntennaGainView { get; private set; }
        public int MinAntennaGainView { get; private set; }

        public int FeederLossView
        {
            get { return m_currentFeederLoss; }
            set
            {
                m_currentFeederLoss = value;
                UpdateEirpValue();
                NotifyOfPropertyChange(() => FeederLossView);
            }
        }

        public double MinCableLossView { get; private set; }
        public double MaxCableLossView { get; private set; }

        public int RequiredTxPowerView
        {
            get { return m_desiredTxPower; }
            set
            {
                m_desiredTxPower = value;
                UpdateEirpValue();
                NotifyOfPropertyChange(() => RequiredTxPowerView);
            }
        }

        public int MinTxPowerView { get; private set; }

        /// <summary>
        /// UpdateEirpValue can also write m_maxTxPower directly when it caps the EIRP, bypassing
        /// this setter and its notification.
        /// </summary>
        public int MaxTxPowerView
        {
            get { return m_maxTxPower; }
            set
            {
                m_maxTxPower = value;
                UpdateEirpValue();
                NotifyOfPropertyChange(() => MaxTxPowerView);
            }
        }

        /// <summary>
        /// IsDualAntennaType is derived from this value and is notified with it. UpdateEirpValue
        /// takes its coefficient from Antenna.AntennaType, not from this field.
        /// </summary>
        public GlobalConsts.eAntennaType AntennaTypeView
        {
            get { return m_antennaType; }
            set
            {
                m_antennaType = value;
                UpdateEirpValue();
                NotifyOfPropertyChange(() => AntennaTypeView);
                NotifyOfPropertyChange(() => IsDualAntennaType);
            }
        }

        public string CurrentEirpView
        {
            get { return m_currentEirp; }
            private set
            {
                m_currentEirp = value;
                NotifyOfPropertyChange(() => CurrentEirpView);
            }
        }

        /// <summary>
        /// The early return on an equal value avoids repeated notifications. Choosing eGpsInternal
        /// forces the dual antenna type, and that setter recomputes the EIRP.
        /// </summary>
        public GlobalConsts.eAntennaConnectionType AntennaConnectionType
        {
            get { return m_antennaConnectionType; }
            set
            {
                if (m_antennaConnectionType == value)
                    return;

                m_antennaConnectionType = value;

                NotifyOfPropertyChange(() => IsAntennaExternal);
                NotifyOfPropertyChange(() => AntennaConnectionType);
                NotifyOfPropertyChange(() => IsAntennaGainAndCableLossEnabled);
                NotifyOfPropertyChange(() => IsAnntennaTypeEnabled);

                if (m_antennaConnectionType == GlobalConsts.eAntennaConnectionType.eGpsInternal)
                    AntennaTypeView = GlobalConsts.eAntennaType.eAntennaDual;
            }
        }

        /// <summary>
        /// A GPS-internal connection also counts as embedded.
        /// </summary>
        public bool IsAntennaEmbedded
        {
            get
            {
                if (m_antennaConnectionType == GlobalConsts.eAntennaConnectionType.eEmbedded ||
                    m_antennaConnectionType == GlobalConsts.eAntennaConnectionType.eGpsInternal)
                    return true;
                return false;
            }
        }

        public bool IsAntennaExternal
        {
            get
            {
                if (m_antennaConnectionType == GlobalConsts.eAntennaConnectionType.eExternalFlex)
                    return true;
                return false;
            }
        }

        public bool IsAntennaConnectionTypeVisible
        {
            get
            {
                if (m_device.Support.PmSupported)
                    return true;
                return false;
            }
        }

        public IList<string> AntennaTypes
        {
            get { return _antennaTypes; }
        }

        public bool IsAntennaTypeNotSupported
        {
            get { return !Model.Support.VlanSuppoted; }
        }

        public IAntenna Antenna { get; private set; }
        #endregion

        /// <summary>
        /// Blocked only for a CPE whose ATPC is supported and not disabled; any device that is not
        /// an ICpe is allowed.
        /// </summary>
        public bool IsTxPowerChangeAllowed
        {
            get
            {
                var cpe = m_device as ICpe;
                if (cpe != null && cpe.Atpc.Supported && cpe.Atpc.Status != AtpcStatuses.Disabled)
                    return false;

                return true;
            }
        }

        public virtual bool GpsAntennaSupported
        {
            get { return false; }
        }

        public bool IsReAlignmentOnStartupEnabled
        {
            get { return _isReAlignmentOnStartupEnabled; }
            set
            {
                _isReAlignmentOnStartupEnabled = value;
                NotifyOfPropertyChange(() => IsReAlignmentOnStartupEnabled);
            }
        }

        public int FrequencyBandId
        {
            get { return _frequencyBandId; }
            set
            {
                _frequencyBandId = value;
                NotifyOfPropertyChange(() => FrequencyBandId);
                NotifyOfPropertyChange(() => IsAntennaGainAndCableLossEnabled);
            }
        }

        /// <summary>
        /// The getter has a side effect: it clears ShowInstallerOnlyTooltip and may set it again.
        /// An attached MIMO antenna disables the fields before anything else is checked. For an
        /// external antenna, a user who is not eWISAInstaller is blocked when the band id's third
        /// and fourth decimal digits are "01"; for example, 120145 gives "01" and shows the
        /// tooltip. A positive id with fewer than four digits makes Substring throw.
        /// </summary>
        public bool IsAntennaGainAndCableLossEnabled
        {
            get
            {
                ShowInstallerOnlyTooltip = false;
                
                if(IsAntennaAttached)
                    return false;

                if (IsAntennaExternal)
                {
                    if (m_settings.UserType != GlobalConsts.eUserType.eWISAInstaller && _frequencyBandId > 0 && _frequencyBandId.ToString().Substring(2,2) == "01")
                    {
                        ShowInstallerOnlyTooltip = true;
                        return false;
                    }
                    return true;
                }
                return false;
            }
        }

        public bool ShowInstallerOnlyTooltip
        {
            get { return _showInstallerOnlyTooltip; }
            set
            {
                _showInstallerOnlyTooltip = value;
                NotifyOfPropertyChange(() => ShowInstallerOnlyTooltip);
            }
        }

        public List<string> AntennaTxModes { get; set; }

        /// <summary>
        /// True only for a remote CPE that supports Gen4, is a regular CPE resource and whose link
        /// is up. SetDirtyAttributes re-reads it inside its callback, so a link change during the
        /// unit request affects the second step.
        /// </summary>
        public bool IsTxModeConfAllowed
        {
            get
            {
                var cpe = m_device as ICpeRemote;
                if (cpe == null)
                    return false;

                return cpe.Support.Gen4Supported && cpe.HsuResourceType == BLConsts.HsuResourceTypes.eRegularCpe && cpe.LinkState == BLConsts.eCpeStates.eUp;
            }
        }

        public GlobalConsts.eAntennaTxMode DesiredAntennaTxMode
        {
            // When configuration is disabled, a stored MultiCode mode is reported as Simultaneous.
            // FindDirtyAttributes and UpdateBtsInitialValues both see this mapped value, while the
            // setter compares against the raw field.
            get
            {
                if (IsAntennaTxModeConfigurationDisabled && _desiredAntennaTxMode == GlobalConsts.eAntennaTxMode.eAntennaTxMultiCode)
                    return GlobalConsts.eAntennaTxMode.eAntennaTxSimmultaneous;
                return _desiredAntennaTxMode;
            }
            set
            {
                if (_desiredAntennaTxMode == value) return;
                _desiredAntennaTxMode = value;
                NotifyOfPropertyChange(() => DesiredAntennaTxMode);
            }
        }

        public bool IsDualAntennaType
        {
            get { return AntennaTypeView == GlobalConsts.eAntennaType.eAntennaDual; }
        }

        public bool IsAntennaAttached
        {
            get { return _isAntennaAttached; }
            set
            {
                _isAntennaAttached = value;
                NotifyOfPropertyChange(() => IsAntennaAttached);
            }
        }

        public bool IsAnntennaTypeEnabled
        {
            get { return IsAntennaExternal && !IsAntennaAttached; }
        }

        public bool IsMimoModesEnabled
        {
            get { return IsDualAntennaType && !IsAntennaAttached; }
        }

        #region Ctors
        /// <summary>
        /// Casts the device to IHaveAntenna, which throws if the device does not implement it. The
        /// first UpdateEirpValue runs with zero gain, loss and band id, so it shows
        /// Antenna.CurrentTxPower plus the coefficient.
        /// </summary>
        public TxAntennaViewModel(IDevice device)
            : base(device)
        {
            Name = "Tx & Antenna";

            Antenna = ((IHaveAntenna)m_device).Antenna;
            _antennaTypes = new List<string> { GlobalResource.antSingle, GlobalResource.antDual };
            AntennaTxModes = new List<string>();

            AddEvents();
            UpdateEirpValue();
        }

        /// <summary>
        /// Records the Tx mode as saved after the base station accepts it; UpdateInitialValues does
        /// not touch AntennaTxMode.
        /// </summary>
        private void UpdateBtsInitialValues()
        {
            _isBtsDataDirty = false;
            m_initialValues.AntennaTxMode = DesiredAntennaTxMode;
        }
        #endregion

        #region Methods

        /// <summary>
        /// Snapshots the current unit values as the new baseline, so later FindDirtyAttributes
        /// calls compare against what was just saved.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            _isDataDirty = false;
            
            m_initialValues.FeederLoss = m_currentFeederLoss;
            m_initialValues.AntennaGain = m_currentAntennaGain;
            m_initialValues.DesiredTxPower = m_desiredTxPower;
            m_initialValues.AntennaType = m_antennaType;
            m_initialValues.AntennaConnectionType = m_antennaConnectionType;
            m_initialValues.IsReAlignmentOnStartupEnabled = IsReAlignmentOnStartupEnabled;

            base.UpdateInitialValues();
        }

        /// <summary>
        /// Sends changed values in two steps: unit attributes first, then the antenna transmit mode
        /// to the base station. The base station step is skipped if the unit request fails. The
        /// callback is called once, with the result of the last request sent.
        /// </summary>
        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // Both flags are cleared, then FindDirtyAttributes(true) queues every changed
            // attribute on the device and the base station and sets the flags again.
            _isBtsDataDirty = false;
            _isDataDirty = false;

            FindDirtyAttributes(true);
            // Unit path: the device request is sent first, and the Tx mode request, if any, is
            // chained from its callback.
            if (_isDataDirty)
            {
                ((IDeviceBase)m_device).SetDataRequest(BLConsts.eMPBLInterrupts.eMpAfMasterConf, delegate(AsyncResponceEventArgs<IUIResponse> hsuArgs)
                                                                           {
                                                                               // if set data command fail don't continue
                                                                               if (hsuArgs != null && hsuArgs.Error != null)
                                                                               {
                                                                                   callback(hsuArgs);
                                                                                   return;
                                                                               }

                                                                               // The unit baseline is updated before the base
                                                                               // station step, so a base station failure leaves the
                                                                               // unit values counted as saved.
                                                                               UpdateInitialValues();

                                                                               // If no Tx mode change is pending, the unit result
                                                                               // is what completes the save.
                                                                               if (_isBtsDataDirty && IsTxModeConfAllowed)
                                                                               {
                                                                                   IoC.Get<IDataAccess>().Sector.Bts.SetDataRequest(BLConsts.eMPBLInterrupts.eMpAfMasterConf,
                                                                                       delegate(AsyncResponceEventArgs<IUIResponse> hbsArgs)
                                                                                       {
                                                                                           if (hbsArgs != null && hbsArgs.Error == null)
                                                                                               UpdateBtsInitialValues();
                                                                                           // The base station result completes the save.
                                                                                           callback(hbsArgs);
                                                                                           
                                                                                       });
                                                                                   return;
                                                                               }

                                                                               callback(hsuArgs);
                                                                           });

                return;
            }

            // Only the Tx mode changed. When neither flag is set, the method returns without
            // calling callback.
            if (_isBtsDataDirty && IsTxModeConfAllowed)
            {
                IoC.Get<IDataAccess>().Sector.Bts.SetDataRequest(BLConsts.eMPBLInterrupts.eMpAfMasterConf,
                    delegate(AsyncResponceEventArgs<IUIResponse> e)
                    {
                        if (e != null && e.Error == null)
                            UpdateBtsInitialValues();                        
                        
                        callback(e);
                    });
            }
            
        }

        /// <summary>
        /// Uses the desired power when capping applies, otherwise the antenna's current power. EIRP
        /// is power + gain/10 - loss/10 + coefficient, rounded to one decimal. For example, power
        /// 25, gain 150 and loss 20 with a coefficient of 0 give 38.0.
        /// </summary>
        public void UpdateEirpValue()
        {
            try
            {
                var MaxEirp = 36;
                // Capping applies to a base station sector with more than four links whose band id
                // text starts with "5801" or equals one of the two listed ids.
                bool cout = Device is IBtsSector && ((IBtsSector)this.Device).MaxNumOfLinks > MAX_NUMBER_OF_LINKS_FOR_EIRP_LIMITATION
                            && (_frequencyBandId.ToString().StartsWith("5801") || _frequencyBandId.ToString() == "510102" || _frequencyBandId.ToString() == "500101");

                int txPower = cout ? m_desiredTxPower : Antenna.CurrentTxPower;

                var eirpNoDipole = txPower + Convert.ToDouble(m_currentAntennaGain / 10d - m_currentFeederLoss / 10d);
                double coefficient = GlobalMethods.GetTxCoefficient(Antenna.AntennaType);
                var eirp = Math.Round(eirpNoDipole + coefficient, 1);
                if (cout && eirp > MaxEirp)
                {
                    // The highest power that keeps the EIRP at the cap, for example 36 + 2.0 -
                    // 15.0 - 0 = 23. Convert.ToInt32 rounds to the nearest integer, with ties
                    // going to the even one.
                    var maxPower = Convert.ToInt32(MaxEirp + m_currentFeederLoss / 10d - Convert.ToDouble(m_currentAntennaGain / 10d) - coefficient);
                    m_maxTxPower = maxPower;
                    if (txPower != Antenna.CurrentTxPower || eirp > MaxEirp)
                    {
                        EirpColor = new SolidColorBrush(Colors.Red);
                        EirpShowErrorTooltip = true;
                    }
                    // The displayed value is clamped to the cap, while the red colour and the
                    // tooltip signal that the requested power exceeds it.
                    eirp = MaxEirp;
                }
                else if (cout && txPower != Antenna.CurrentTxPower && eirp > MaxEirp)
                {
                    EirpColor = new SolidColorBrush(Colors.Red);
                    EirpShowErrorTooltip = true;
                }
                else
                {
                    // Any case that is not capped resets the colour and clears the error tooltip.
                    EirpColor = new SolidColorBrush(Colors.Black);
                    EirpShowErrorTooltip = false;
                }
                // The invariant culture always prints a '.' decimal separator, whatever the UI
                // culture.
                CurrentEirpView = Convert.ToString(eirp, CultureInfo.InvariantCulture);
            }
            catch (Exception ex)
            {
                // Any exception is logged and swallowed; the EIRP text and colour keep their
                // previous values.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Runs only in configuration mode and adds at most one alert; a connection type mismatch
        /// takes precedence over an antenna type mismatch.
        /// </summary>
        internal override void CreateWarningMessage()
        {
            if (!IsConfig)
                return;

            if (m_antennaConnectionType != m_initialValues.AntennaConnectionType)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.eAntennaTypeMismatch, GlobalConsts.eNodeNames.ANTENNA_UNII_TRANSCEIVER, GlobalConsts.eSeverities.eWarning, "");
            }
            else if (m_antennaType != m_initialValues.AntennaType)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.eAntennaGainSettingMismatch, GlobalConsts.eNodeNames.ANTENNA_UNII_TRANSCEIVER, GlobalConsts.eSeverities.eWarning, "");                
            }
        }

        #endregion

        #region properties
        internal override bool IsValid
        {
            get
            {
                // The getter depends only on the antenna type, so the page is invalid just when
                // the diversity type is selected; the value stored by the setter is not read here.
                return AntennaTypeView != GlobalConsts.eAntennaType.eAntennaDiversity;
            }
            set
            {
                m_bIsValid = value;
                NotifyOfPropertyChange(() => IsValid);

            }
        }
        #endregion

        #region Private functions

        /// <summary>
        /// Ranges are set before their values. Each power setter recomputes the EIRP as it goes,
        /// but FrequencyBandId is assigned afterwards and its setter does not recompute, so the
        /// band-dependent cap is applied on the next call, such as the one in OnActivate.
        /// </summary>
        protected override void InitPageFields()
        {
            MinCableLossView = 0;
            MaxCableLossView = MAX_FEEDER_LOSS;
            FeederLossView = m_initialValues.FeederLoss;

            MinAntennaGainView = m_initialValues.MinAntennaGain;
            MaxAntennaGainView = m_initialValues.MaxAntennaGain;
            AntennaGainView = m_initialValues.AntennaGain;

            MinTxPowerView = m_initialValues.MinTxPower;
            MaxTxPowerView = m_initialValues.MaxTxPower;
            RequiredTxPowerView = m_initialValues.DesiredTxPower;

            AntennaTypeView = m_initialValues.AntennaType;

            // Assigned after AntennaTypeView, so a GPS-internal connection overrides the stored
            // antenna type with dual.
            AntennaConnectionType = m_initialValues.AntennaConnectionType;
            IsReAlignmentOnStartupEnabled = m_initialValues.IsReAlignmentOnStartupEnabled;
            FrequencyBandId = m_initialValues.FrequencyBandId;

            // Must be set before the list is built, because the list depends on it. The entries
            // keep the order Diversity, Simultaneous, MultiCode, and Diversity and MultiCode
            // appear only when diversity is supported or is the current mode. Entries are appended
            // to the existing list.
            DesiredAntennaTxMode = m_initialValues.AntennaTxMode;
            var converter = new AntennaTxModeToStringConverter();
            if (IsDiversityAntennaTxModeSupported || DesiredAntennaTxMode == GlobalConsts.eAntennaTxMode.eAntennaTxDiversity)
                AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.eAntennaTxDiversity, null, null, null));
            AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.eAntennaTxSimmultaneous, null, null, null));
            if (IsDiversityAntennaTxModeSupported || DesiredAntennaTxMode == GlobalConsts.eAntennaTxMode.eAntennaTxDiversity)
                AntennaTxModes.Add((string)converter.Convert(GlobalConsts.eAntennaTxMode.eAntennaTxMultiCode, null, null, null));

            // The Contains check keeps the triple entry from being added twice when the fields are
            // initialised again.
            if (AntennaConnectionType == GlobalConsts.eAntennaConnectionType.eTriple && !_antennaTypes.Contains(GlobalResource.antTriple))
                _antennaTypes.Add(GlobalResource.antTriple);
            
            // Only a MIMO attachment counts as attached; this disables the type, gain, loss and
            // MIMO mode controls.
            IsAntennaAttached = m_initialValues.AttachedAntennaType == AttachedAntennaTypes.Mimo;
            base.InitPageFields();
        }

        /// <summary>
        /// Subscribed once in the constructor; OnActivate does not subscribe again after
        /// RemoveEvents.
        /// </summary>
        private void AddEvents()
        {
            ((INotifyPropertyChanged) Antenna).PropertyChanged += AntennaOnPropertyChanged;
        }

        private void RemoveEvents()
        {
            if (m_device != null)
                ((INotifyPropertyChanged) Antenna).PropertyChanged -= AntennaOnPropertyChanged;
        }

        /// <summary>
        /// Only CurrentTxPower changes matter, since they alter the power used when capping does
        /// not apply. The work is sent through Dispatch.OnUiThread, so the brushes and text it sets
        /// are updated on the UI thread.
        /// </summary>
        private void AntennaOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("CurrentTxPower") && m_device != null)
                Dispatch.OnUiThread(UpdateEirpValue);
        }

        #endregion

        /// <summary>
        /// With isAddToQueueRequired false this only detects changes; with true it also queues the
        /// writes that SetDirtyAttributes sends.
        /// </summary>
        protected override bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            _isDataDirty = false;
            bool bIsAntennaConnectionTypeChanged = false;            
            if (base.FindDirtyAttributes(isAddToQueueRequired))
            {                
                _isDataDirty = true;
            }

            if (m_desiredTxPower != m_initialValues.DesiredTxPower)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.DesiredTxPower, m_desiredTxPower);
                }
                _isDataDirty = true;
            }

            // A changed connection type also forces the antenna type to be rewritten further down,
            // and in configuration mode it requests a resync.
            if (m_antennaConnectionType != m_initialValues.AntennaConnectionType)
            {
                if (IsConfig)
                {
                    IsResyncRequired = true;
                }
                bIsAntennaConnectionTypeChanged = true;
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.AntennaConnectionType, (int) m_antennaConnectionType);
                }
                _isDataDirty = true;
            }

            // Feeder loss and antenna gain are compared and written only for an external antenna;
            // for other connection types their edits are ignored.
            if (m_currentFeederLoss != m_initialValues.FeederLoss && IsAntennaExternal)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.FeederLoss, m_currentFeederLoss);
                }
                _isDataDirty = true;
            }
            if (m_currentAntennaGain != m_initialValues.AntennaGain && IsAntennaExternal)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.AntennaGain, m_currentAntennaGain);
                }
                _isDataDirty = true;
            }

            if (IsAntennaExternal && (m_antennaType != m_initialValues.AntennaType || bIsAntennaConnectionTypeChanged))
            {
                if (IsConfig)
                    IsResyncRequired = true;

                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.AntennaType, (int)m_antennaType);
                }
                _isDataDirty = true;
            }

            // The Tx mode is written on the base station for this CPE's id, not on the device, and
            // only sets _isBtsDataDirty.
            if (IsTxModeConfAllowed && DesiredAntennaTxMode != m_initialValues.AntennaTxMode) {
                var bts = IoC.Get<IDataAccess>().Sector.Bts;

                if (isAddToQueueRequired)
                    bts.SetAttributeData(MibAttributes.AntennaAirTxMode, (int)DesiredAntennaTxMode, ((ICpe)m_device).CpeId);
                _isBtsDataDirty = true;
            }

            return _isDataDirty || _isBtsDataDirty;
        }

        public bool IsDiversityAntennaTxModeSupported {
            // Diversity is unsupported for a single band id, read from the antenna rather than
            // from the page's FrequencyBandId.
            get { return !Antenna.FrequencyBandId.ToString().Equals("350102"); }
        }

        public bool IsAntennaTxModeConfigurationSupported {
            get { return IsMimoModesEnabled && (IsDiversityAntennaTxModeSupported || DesiredAntennaTxMode == GlobalConsts.eAntennaTxMode.eAntennaTxDiversity); }
        }

        public bool IsAntennaTxModeConfigurationDisabled {
            get { return !IsDiversityAntennaTxModeSupported; }
        }

        #region IDataErrorInfo Members
        /// <summary>
        /// Returns an empty string for every column, so no field reports a data error through this
        /// indexer.
        /// </summary>
        public override string this[string columnName]
        {
            get { return string.Empty; }
        }
        #endregion
        
        /// <summary>
        /// Hides validation feedback and recomputes the EIRP with the band id and power values
        /// current at activation.
        /// </summary>
        public override void OnActivate()
        {
            ValidationEnabled = false;
            UpdateEirpValue();
            base.OnActivate();
        }

        public override void OnDeactivate(bool close)
        {
            // Unsubscribes from the antenna before the base deactivation, so later antenna changes
            // no longer update this page.
            RemoveEvents();
            base.OnDeactivate(close);
        }
    }
}
