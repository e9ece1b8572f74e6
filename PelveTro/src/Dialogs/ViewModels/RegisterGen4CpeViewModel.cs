/*
 * Drives the dialog that either registers an unregistered CPE with its base station (m_bts) or
 * changes the service parameters of one that is already registered. The constructor chooses the
 * mode from the CPE link state and stores it in IsRegisterWindow, which nearly every later
 * decision reads. InitDataSelectors then fills the choice lists and the starting resource type,
 * and each assignment to DesiredResourceType runs ResourceTypeChanged to reset evaluation and the
 * Register button. OnViewLoaded seeds the DL/UL selection from the CPE and snapshots the initial
 * values. Register compares the page against that snapshot, stops any running evaluation, and then
 * sends either a register operation or a change-parameters operation. The change callback pushes
 * antenna, delay-sensitivity and link-quality changes only when they differ.
 */
using static WmuxCommonCS.GlobalConsts;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;
using Constants = WmuxCommonCS.GlobalResource;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// IsRegisterWindow is fixed in the constructor and is never changed afterwards in this class,
    /// so a dialog instance stays either a registration dialog or an update dialog for its whole
    /// life.
    /// </summary>
    public class RegisterGen4CpeViewModel : RegisterCpeBase,IHaveHelpId
    {
        #region Fields

        private string _serviceCategoryName;
        private ResourcesSelectionGen4ViewModel _resourcesSelectionData;
        private HsuResourceTypes _desiredResourceType;
        private HsuDelaySensitivities _desiredSensitivityMode;
        private bool _isResourceTypeLegendVisible;
        private bool _isDelaySencitivityLegendVisible;
        /// <summary>
        /// Produces the display strings for resource types. Both InitDataSelectors and
        /// OnServiceTypeChanged go through it, so removing the Assured entry depends on the
        /// converter returning the same string each time.
        /// </summary>
        private ResourceTypeConverter _resourcesTypeConverter;
        /// <summary>
        /// Together with the three fields below, holds a snapshot taken by UpdateInitValues after
        /// the view loads. IsPageDirty compares the current choices with these values to decide
        /// whether Register sends anything.
        /// </summary>
        private int _initResourcesDl;
        private int _initResourcesUl;
        private HsuResourceTypes _initResourceType;
        private GlobalConsts.eAntennaTxMode _initAntennaTxMode;

        #endregion

        #region Properties
        public string HelpID
        {
            // Uses the runtime type name, so any subclass automatically gets its own help id.
            get { return GetType().ToString(); }
        }
        public List<string> SensitivityModes
        {
            get; set;
        }
        public ObservableCollection<string> ResourceTypesList
        {
            get; set;
        }
        public bool IsInRadiusMode
        {
            // A null Radius counts as not being in Radius mode rather than failing.
            get { return m_bts.Radius != null && m_bts.Radius.AuthorizationEnabled; }
        }
        public ResourcesSelectionGen4ViewModel ResourcesSelectionData
        {
            get { return _resourcesSelectionData; }
            set
            {
                // Assigning the same instance again raises no change notification.
                if (_resourcesSelectionData == value)
                    return;

                _resourcesSelectionData = value;

                NotifyOfPropertyChange(() => ResourcesSelectionData);
            }
        }
        public HsuResourceTypes DesiredResourceType
        {
            get { return _desiredResourceType; }
            set
            {
                // There is no equality guard, so assigning the current value again still runs
                // ResourceTypeChanged. That call stops any evaluation and recomputes the
                // evaluation and registration flags.
                _desiredResourceType = value;
                NotifyOfPropertyChange(() => DesiredResourceType);
                ResourceTypeChanged(value);
            }
        }
        public HsuDelaySensitivities DesiredSensitivityMode
        {
            get { return _desiredSensitivityMode; }
            set
            {
                _desiredSensitivityMode = value;
                NotifyOfPropertyChange(() => DesiredSensitivityMode);
            }
        }
        public override bool IsEvaluationEnabled
        {
            get
            {
                // Residential HSUs never get evaluation, whatever the base class reports.
                if (IsHsuResidential)
                    return false;
                return base.IsEvaluationEnabled;
            }
            set
            {
                base.IsEvaluationEnabled = value;
            }
        }
        public bool IsHsuResidential
        {
            get; set;
        }
        public override bool IsErrorOnPage
        {
            get
            {
                // Assured is treated as a page error. Register therefore returns right after
                // enabling validation, and an Assured selection cannot be submitted from this
                // dialog.
                if (DesiredResourceType == HsuResourceTypes.Assured)
                    return true;
                else
                    return base.IsErrorOnPage;
            }
        }
        public bool IsAssuredAllowed
        {
            get
            {
                if (IsHsuResidential)
                    return false;

                // A new registration also needs at least one free DL and one free UL resource on
                // the base station. For example, with DownlinkPercentage 80, DL 4 and UL 0 the
                // result is false.
                if (IsRegisterWindow)
                {
                    return m_bts.BeRatio.DownlinkPercentage < GlobalConsts.HUNDRED_PERCENT &&
                           m_bts.NumOfResources.DownLink > 0 && m_bts.NumOfResources.UpLink > 0;
                }
                // When editing, only the BE ratio matters; at 100 percent Assured is not allowed.
                return m_bts.BeRatio.DownlinkPercentage < GlobalConsts.HUNDRED_PERCENT;
            }
        }
        public bool IsResourceTypeLegendVisible
        {
            get { return _isResourceTypeLegendVisible; }
            set
            {
                _isResourceTypeLegendVisible = value;
                NotifyOfPropertyChange(() => IsResourceTypeLegendVisible);
            }
        }
        public bool IsDelaySencitivityLegendVisible
        {
            get { return _isDelaySencitivityLegendVisible; }
            set
            {
                _isDelaySencitivityLegendVisible = value;
                NotifyOfPropertyChange(() => IsDelaySencitivityLegendVisible);
            }
        }

        public ISupportBts SupportBts
        {
            get
            {
                if (m_bts == null)
                    return null;
                return m_bts.Support;
            }
        }

        public bool IsResourceTypeChooseAvailable
        {
            get; set;
        }

        #endregion
        #region ctor
        public RegisterGen4CpeViewModel(ICpeRemote cpe)
            : base(cpe)
        {
            _resourcesTypeConverter = new ResourceTypeConverter();
            // A new registration starts with Register disabled until ResourceTypeChanged or a
            // positive evaluation result enables it.
            if (m_cpe.LinkState == BLConsts.eCpeStates.Unregistered)
            {
                IsRegistrationEnabled = false;
                IsRegisterWindow = true;
            }
            else
                IsRegisterWindow = false;

            // The resource type can be chosen only when the base station runs as HBS.
            IsResourceTypeChooseAvailable = m_bts.HbsType == HbsOperationType.HBS;

            // Link quality detection is edited only for registered CPEs whose base station
            // supports it.
            if (m_bts.Support.LinkQualityDetectionSupported && !IsRegisterWindow)
                _linkQualityDetection = new LinkQualityDetectionHsuConfigViewModel(m_bts, m_cpe, this);

            // Must run after IsRegisterWindow is set, because InitDataSelectors and the
            // ResourceTypeChanged calls it triggers both read that flag.
            InitDataSelectors();
        }

        #endregion

        protected override void UpdateResourcesData()
        {
            // When editing, the CPE's own current allocation is added back because it can be
            // reassigned. For example, 20 free DL on the base station plus 15 held by the CPE
            // gives 35 available.
            ResourcesSelectionData = new ResourcesSelectionGen4ViewModel(m_cpe)
            {
                AvailableDlResources = IsRegisterWindow ? m_bts.NumOfResources.DownLink : m_bts.NumOfResources.DownLink + m_cpe.NumOfResources.DownLink,
                AvailableUlResources = IsRegisterWindow ? m_bts.NumOfResources.UpLink : m_bts.NumOfResources.UpLink + m_cpe.NumOfResources.UpLink
            };
        }

        #region IScreen Implementation

        public override ICommand RegisterCommand
        {
            
            get
            {
                // Volume needs no DL/UL legality check because Volume always sends 0 resources.
                // Any other type needs both selections within the available amounts. The condition
                // is re-queried when IsRegistrationEnabled changes.
                return
                    ActionCommand.When(() => IsRegistrationEnabled &&
                                             m_bts != null && m_cpe != null &&
                                             (
                                              DesiredResourceType == HsuResourceTypes.Volume
                                              ||
                                              (ResourcesSelectionData != null && ResourcesSelectionData.IsDlValueLegal &&
                                               ResourcesSelectionData.IsUlValueLegal)
                                             )
                        ).Do(Register).RequeryOnPropertyChanged(this, "IsRegistrationEnabled");
            }
        }

        public ICommand ShowDelaySensitivityLegendCommand
        {
            get
            {
                // The two legends are mutually exclusive: opening one closes the other, and
                // clicking the same one again toggles it.
                return ActionCommand.Do(() =>
                                             {
                                                 IsResourceTypeLegendVisible = false;
                                                 IsDelaySencitivityLegendVisible = !IsDelaySencitivityLegendVisible;
                                             });
            }
        }

        public ICommand ShowResourceTypeLegendCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    IsDelaySencitivityLegendVisible = false;
                    IsResourceTypeLegendVisible = !IsResourceTypeLegendVisible;
                });
            }
        }

        #endregion

        protected override void OnActivate()
        {
            base.OnActivate();
            // ServiceCategoryId is 1-based and 0 means none. For example, id 3 needs at least 3
            // categories and reads index 2.
            if (!IsRegisterWindow && IsInRadiusMode && m_cpe.ServiceCategoryId > 0 &&
                m_bts.HsuCategories.ServiceCategories.Count > (m_cpe.ServiceCategoryId - 1))
            {
                var serviceCategory = m_bts.HsuCategories.ServiceCategories[m_cpe.ServiceCategoryId - 1];
                ServiceCategoryName = serviceCategory.CategoryName;
            }

            // For a registered CPE the evaluation table is shown only for Throughput.
            if (!IsRegisterWindow)
                EvalTableVisibility = DesiredResourceType == HsuResourceTypes.Throughput;
        }

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);


            UpdateAntennaMode();

            if (!IsRegisterWindow)
            {
                // Asks the base station for the TTL data of this CPE when supported.
                if (m_bts.Support.TtlSupported)
                    m_bts.GetDataRequest(eMPBLInterrupts.eMPBLInterruptSRTtl, null, m_cpe.CpeId);

                // The selection is seeded before the handlers are attached below, so seeding does
                // not fire ResourcesDataValueChanged. The snapshot is taken after seeding.
                ResourcesSelectionData.SelectedDlValue = m_cpe.NumOfResources.DownLink;
                ResourcesSelectionData.SelectedUlValue = m_cpe.NumOfResources.UpLink;
                UpdateInitValues();
            }
            ResourcesSelectionData.DlResourcesSelectionValueChanged += ResourcesDataValueChanged;
            ResourcesSelectionData.UlResourcesSelectionValueChanged += ResourcesDataValueChanged;
            // This runs after the snapshot, so a registered Throughput CPE forced to Volume here
            // already counts as a changed page in IsPageDirty.
            if (m_bts.BeRatio.DownlinkPercentage == GlobalConsts.HUNDRED_PERCENT)
                DesiredResourceType = HsuResourceTypes.Volume;
        }

        /// <summary>
        /// Reads DL, UL and antenna mode from the CPE itself, while the resource type comes from
        /// DesiredResourceType as set during initialization.
        /// </summary>
        private void UpdateInitValues()
        {
            _initResourceType = DesiredResourceType;
            _initResourcesDl = m_cpe.NumOfResources.DownLink;
            _initResourcesUl = m_cpe.NumOfResources.UpLink;
            _initAntennaTxMode = m_cpe.Antenna.AntennaTxMode;
        }


        /// <summary>
        /// Attached by Evaluate. When Download changes and both Download and Upload parse as
        /// positive numbers while evaluation runs, the handler detaches itself and enables
        /// Register. For example, Download 12.5 and Upload 0 leaves it attached.
        /// </summary>
        private void ResourcesPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {             
            var hsuRes = sender as IHsuResource;
            if (hsuRes == null)
                return;

            if (e.PropertyName.Equals("Download"))
            {
                double dl = 0;
                double ul = 0;
                if (double.TryParse(hsuRes.Download.ToString(), out dl))
                {
                    if (double.TryParse(hsuRes.Upload.ToString(), out ul) && dl > 0 && ul > 0)
                    {
                        if (IsEvaluationInProcess)
                        {
                            ResourcesSelectionData.Resources.PropertyChanged -= ResourcesPropertyChanged;
                            IsRegistrationEnabled = true;

                            CalculateLastEfficientValue();
                        }
                    }
                }
            }
        }

        protected override void AntennaModeChanged()
        {
            // Changing the antenna mode during evaluation stops the evaluation. Otherwise Register
            // is enabled only when the chosen mode differs from the CPE's current mode.
            if (IsEvaluationInProcess)
            {
                SetStopEvaluation(null);
            }
            else
            {
                if (m_cpe.Antenna.AntennaTxMode != DesiredAntennaTxMode)
                    IsRegistrationEnabled = true;
                else
                    IsRegistrationEnabled = false;
            }
        }

        #region Implementation

        public string ServiceCategoryName
        {
            get { return _serviceCategoryName; }
            set
            {
                _serviceCategoryName = value;
                NotifyOfPropertyChange(() => ServiceCategoryName);
            }
        }


        public override void Evaluate()
        {
            // In a new registration, Register stays disabled until the first positive evaluation
            // result re-enables it through ResourcesPropertyChanged.
            IsEvaluationEnabled = false;
            if (IsRegisterWindow)
                IsRegistrationEnabled = false;

            if (ResourcesSelectionData.Resources != null)
            {
                // A running evaluation is stopped before a new one starts.
                if (IsEvaluationInProcess)
                {
                    SetStopEvaluation(null);
                }
                ResourcesSelectionData.Resources.PropertyChanged += ResourcesPropertyChanged;
            }

            EvalTableVisibility = true;
            // The base sends the evaluation request; SetEvalCallback then marks evaluation as in
            // process and starts the cycle.
            SetEvaluation();
        }

        private bool IsPageDirty()
        {
            // The page is clean when the type is unchanged, the DL/UL values match (checked only
            // for Throughput), the antenna mode is unchanged and the link quality detection has no
            // edits. For example, Volume to Volume with a different DL selection is not dirty.
            return !(_initResourceType == DesiredResourceType &&
                     (DesiredResourceType != HsuResourceTypes.Throughput ||
                      (_initResourcesDl == ResourcesSelectionData.SelectedDlValue &&
                       _initResourcesUl == ResourcesSelectionData.SelectedUlValue)) &&
                     _initAntennaTxMode == DesiredAntennaTxMode &&
                     !(_linkQualityDetection != null && _linkQualityDetection.IsDirty));
        }
        public override void Register()
        {
            // Checks run in this order: BE availability, then page errors with validation shown,
            // then the dirty check. Each failure returns before any timers or evaluation are
            // touched.
            if (!CheckBeRegistrationAllowed())
                return;

            ValidationEnabled = true;
            if (IsErrorOnPage)
                return;
            // An unchanged page sends nothing and leaves the dialog open.
            if (!IsPageDirty())
            {
                return;
            }

            // This also unhooks the selection handlers, so later selection changes no longer reach
            // ResourcesDataValueChanged.
            RemoveTimers();

            if (IsEvaluationInProcess)
            {
                // The register or update request is deferred until the base station confirms that
                // evaluation has stopped. If that fails, the user is told and nothing is sent.
                SetStopEvaluation(e =>
                {
                    if (e == null || e.Error != null)
                    {
                        System.Diagnostics.Trace.WriteLine("ERROR: Callback received with an Error.");
                        MessageBoxViewModel.Show("Set command to stop Evaluation process is failed.", DisplayName);
                        return;
                    }
                    IsEvaluationInProcess = false;//need to clear timers to avoid timeout event handler to be invoked
                    if (m_cpe.LinkState == BLConsts.eCpeStates.Unregistered)
                        RegisterCpeDevice();
                    else
                        UpdateCpeServiceParams();
                });
                return;
            }
            if (m_cpe.LinkState == BLConsts.eCpeStates.Unregistered)
                RegisterCpeDevice();
            else
                UpdateCpeServiceParams();
        }

        private bool CheckBeRegistrationAllowed()
        {
            bool res = true;
            // Volume needs a free BE slot only for a new registration or when switching from
            // Throughput. For example, with MaxAvailableBeHsus 0 an already-registered Volume CPE
            // may still be changed.
            if (IsRegisterWindow && DesiredResourceType == HsuResourceTypes.Volume &&
                m_bts.MaxAvailableBeHsus == 0)
                res = false;
            else if (!IsRegisterWindow && DesiredResourceType == HsuResourceTypes.Volume
                     && m_cpe.HsuResourceType == HsuResourceTypes.Throughput &&
                     m_bts.MaxAvailableBeHsus == 0)
                res = false;
            if (!res)
            {
                MessageBoxViewModel.Show(Constants.NoBeResourcesAvailable, DisplayName,
                                    MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return false;
            }
            return true;
        }

        private void RegisterCpeDevice()
        {
            // Built once and only when geo information exists. Invariant culture keeps '.' as the
            // decimal separator, as in "32.1,34.8".
            if (_geoLocation == null && m_cpe.GeoInformation != null)
                _geoLocation = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", m_cpe.GeoInformation.DeviceLatitude, m_cpe.GeoInformation.DeviceLongitude);

            // With Volume, 0 DL/UL resources are sent and the delay sensitivity is forced to
            // NotSensitive, whatever the user selected.
            DeviceMonitorViewModelBase.SetOperation(m_bts, SetRegisterCallback, new CpeOperationCmd()
                {
                    Operation = CpeOperation.RegisterWithHsuDelaySensitivityAndHsuResourceType,
                    MacAddress = m_cpe.Product.MacAddress ?? string.Empty,
                    AntTxMode = GetAntennaTxMode(),
                    MirUL = (int)MaximumInformationRate.CurrentMIRUpLink,
                    MirDL = (int)MaximumInformationRate.CurrentMIRDownLink,
                    ResourcesDl = DesiredResourceType == HsuResourceTypes.Volume ? 0 : ResourcesSelectionData.SelectedDlValue,
                    ResourcesUl = DesiredResourceType == HsuResourceTypes.Volume ? 0 : ResourcesSelectionData.SelectedUlValue,
                    Name = CpeName,
                    Location = Location,
                    GeoLocation = _geoLocation,
                    Parameter = 1,
                    HsuResourceType = DesiredResourceType,
                    DelaySensitivity = DesiredResourceType == HsuResourceTypes.Volume
                                ? HsuDelaySensitivities.NotSensitive
                                : DesiredSensitivityMode,
                });
        }

        private void UpdateCpeServiceParams()
        {
            // Sends only the resources and the resource type. Antenna mode, delay sensitivity and
            // link quality are applied afterwards in UpdateServiceCallback.
            DeviceMonitorViewModelBase.SetOperation(m_bts, UpdateServiceCallback, new CpeOperationCmd()
                {
                    Operation = CpeOperation.ChangeHsuParameters,
                    MacAddress = m_cpe.Product.MacAddress ?? string.Empty,
                    ResourcesDl = DesiredResourceType == HsuResourceTypes.Volume ? 0 : ResourcesSelectionData.SelectedDlValue,
                    ResourcesUl = DesiredResourceType == HsuResourceTypes.Volume ? 0 : ResourcesSelectionData.SelectedUlValue,
                    HsuResourceType = DesiredResourceType
                });
        }

        private void UpdateServiceCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // On failure the user is told and the dialog stays open.
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(Constants.genMsg_SET_FAILED, DisplayName,
                                   MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return;
            }
            // Each changed value is staged with SetAttributeData or SetData and committed by one
            // SetDataRequest. When nothing else changed, the dialog closes directly.
            bool updateNeeded = false;
            if (m_cpe.Antenna.AntennaTxMode != DesiredAntennaTxMode)
            {
                m_bts.SetAttributeData(MibAttributes.AntennaAirTxMode, (int)DesiredAntennaTxMode, m_cpe.CpeId);
                updateNeeded = true;
            }
            if (m_cpe.DelaySensitivity != DesiredSensitivityMode)
            {
                m_bts.SetAttributeData(MibAttributes.HsuDelaySensitivity, (int)DesiredSensitivityMode, m_cpe.CpeId);
                updateNeeded = true;
            }
            if (_linkQualityDetection != null && IsLinkQualityDetectionSupported && _linkQualityDetection.IsDirty)
            {
                _linkQualityDetection.SetData();
                updateNeeded = true;
            }
            
            if (updateNeeded)
                m_bts.SetDataRequest(eMPBLInterrupts.HsuParams, UpdateParametersCallback);
            else
                TryClose();
        }

        public void OnServiceTypeChanged()
        {
            // Removes the Assured entry only if it is present, so repeated calls do nothing more.
            string assuredString = (string)_resourcesTypeConverter.Convert(HsuResourceTypes.Assured, null, null, null);
            if (ResourceTypesList.Contains(assuredString))
                ResourceTypesList.Remove(assuredString);
        }

        #endregion

        private void InitDataSelectors()
        {
            var delayConverter = new HsuDelaySensitivityConverter();
            // Assured is not offered by default; it is inserted below only when it ends up as the
            // initial type.
            ResourceTypesList = new ObservableCollection<string>()
                {
                    (string)_resourcesTypeConverter.Convert(HsuResourceTypes.Volume, null, null, null),
                    (string)_resourcesTypeConverter.Convert(HsuResourceTypes.Throughput, null, null, null)
                };
            SensitivityModes = new List<string>()
                                    {
                                        (string)delayConverter.Convert(HsuDelaySensitivities.Sensitive, null, null, null),
                                        (string)delayConverter.Convert(HsuDelaySensitivities.NotSensitive, null, null, null)
                                    };
            // Must be set before DesiredResourceType because IsAssuredAllowed reads it.
            IsHsuResidential = GlobalMethods.IsResidentialHsu(m_cpe.MobilityType);

            DesiredSensitivityMode = IsRegisterWindow ? HsuDelaySensitivities.NotSensitive : m_cpe.DelaySensitivity;
            if (IsRegisterWindow)
            {
                // A new registration keeps the CPE's type only when Assured is allowed, and
                // otherwise falls back to Volume.
                DesiredResourceType = IsAssuredAllowed ? m_cpe.HsuResourceType : HsuResourceTypes.Volume;
            }
            else
            {
                DesiredResourceType = m_cpe.HsuResourceType;
            }
            // HSU-only mode overrides both branches above. That causes a second
            // ResourceTypeChanged run.
            if (m_bts.HbsType == HbsOperationType.HSU)//HSU only mode
                DesiredResourceType = HsuResourceTypes.Volume;

            // Assured is inserted at the front so the current value has a matching list entry.
            if (DesiredResourceType == HsuResourceTypes.Assured)
                ResourceTypesList.Insert(0,
                                         (string)
                                         _resourcesTypeConverter.Convert(HsuResourceTypes.Assured, null, null, null));
        }


        protected override void RemoveTimers()
        {
            base.RemoveTimers();
            // Null-checked because ResourcesSelectionData is created by UpdateResourcesData and
            // may not exist yet.
            if (ResourcesSelectionData != null)
            {
                ResourcesSelectionData.DlResourcesSelectionValueChanged -= ResourcesDataValueChanged;
                ResourcesSelectionData.UlResourcesSelectionValueChanged -= ResourcesDataValueChanged;
            }
        }

        protected override void CalculateLastEfficientValue()
        {
        }

        protected override void SetEvalCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // On error the failure is only traced, and evaluation is not marked as in process.
            if (e == null || e.Error != null)
            {
                System.Diagnostics.Trace.WriteLine("ERROR: Callback received with an Error.");
                return;
            }
            IsEvaluationInProcess = true;
            CalculateLastEfficientValue();
            StartEvaluationCycle();
        }
        private void ResourceTypeChanged(HsuResourceTypes newType)
        {
            // A type change always stops a running evaluation first.
            if (IsEvaluationInProcess)
            {
                SetStopEvaluation(null);
                IsEvaluationInProcess = false;
            }
            IsEvaluationEnabled = (newType == HsuResourceTypes.Throughput);
            // In a new registration this part is always false, because IsEvaluationInProcess was
            // cleared just above. When editing, the table shows only if the CPE already has the
            // newly chosen Throughput type.
            EvalTableVisibility = (newType == HsuResourceTypes.Throughput) &&
                                    ((IsRegisterWindow && IsEvaluationInProcess) ||
                                     (!IsRegisterWindow && m_cpe.HsuResourceType == newType));
            // A new registration can go straight to Register only for Volume; Throughput waits for
            // an evaluation result. When editing, Register is enabled only when switching to
            // Volume from another type.
            if (IsRegisterWindow)
                IsRegistrationEnabled = (newType == HsuResourceTypes.Volume);
            else
                IsRegistrationEnabled = (m_cpe.HsuResourceType != newType &&
                                         newType == HsuResourceTypes.Volume);

        }
    }
}
