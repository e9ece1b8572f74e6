/*
 * Adds separate uplink and downlink time-slot selection to the register/edit CPE dialog, using the
 * RegisterCpeView layout. GetTimeSlotsCallback hands the received list to a
 * TimeSlotsSelectionDbaViewModel, presets both directions from the CPE's current counts when
 * editing, and routes both change events to ResourcesDataValueChanged. Register warns about
 * automatic realignment when counts are small. It then either sends a register command carrying
 * both counts, or writes the uplink count and link-quality settings before the base class handles
 * downlink and antenna changes. Residential HSU units skip evaluation: evaluation is always
 * disabled, registration always enabled, and Register sends the command directly.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Async;
using LogoFX.Infra;
using MessageBoxResult = System.Windows.MessageBoxResult;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Shares the view of the common register dialog rather than one named after this class.
    /// </summary>
    [UseView("RegisterCpeView")]
    public class RegisterCpeDbaViewModel : RegisterCpeBeforeGen4Base, IHaveHelpId
    {
        /// <summary>
        /// Category name shown in edit mode when RADIUS authorization is active; it is set only in
        /// OnActivate.
        /// </summary>
        private string _serviceCategoryName;

        /// <summary>
        /// True only when the base station has RADIUS settings with authorization enabled.
        /// </summary>
        public bool IsInRadiusMode
        {
            get { return m_bts.Radius != null && m_bts.Radius.AuthorizationEnabled; }
        }

        /// <summary>
        /// Set once in the constructor from the CPE's mobility type.
        /// </summary>
        public bool IsHsuResidential { get; set; }

        public override bool IsEvaluationEnabled
        {
            get
            {
                // Residential units cannot be evaluated, whatever the base value holds.
                if (IsHsuResidential)
                    return false;

                return base.IsEvaluationEnabled;
            }
            set { base.IsEvaluationEnabled = value; }
        }

        public override bool IsRegistrationEnabled
        {
            get
            {
                // Residential units may always register, so they do not depend on the evaluation
                // step that enables registration in register mode.
                if (IsHsuResidential)
                    return true;

                return base.IsRegistrationEnabled;
            }
            set { base.IsRegistrationEnabled = value; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public RegisterCpeDbaViewModel(ICpeRemote cpe)
            : base(cpe)
        {
            IsHsuResidential = GlobalMethods.IsResidentialHsu(m_cpe.MobilityTypeInCpe);

            // Link-quality settings exist only when editing a registered CPE on a base station
            // that supports them. Otherwise the field stays null and ChangeCpeParameters skips it.
            if (m_bts.Support.LinkQualityDetectionSupported && !IsRegisterWindow)
                _linkQualityDetection = new LinkQualityDetectionHsuConfigViewModel(m_bts, m_cpe, this);
        }

        protected override void UpdateResourcesData()
        {
            // Available counts start from the base station's free downlink and uplink resources,
            // with a minimum of 1. Residential units are also limited to a maximum of one slot.
            TimeSlotMonitorData =
                new TimeSlotsSelectionDbaViewModel(m_cpe)
                    {
                        AvailableTimeSlots = m_bts.NumOfResources.DownLink,
                        AvailableTimeSlotsUL = m_bts.NumOfResources.UpLink,
                        MinTimeSlotsValue = 1,
                        MaxTimeSlotsValue = GlobalMethods.IsResidentialHsu(m_cpe.MobilityTypeInCpe)
                                                ? 1
                                                : m_bts.MaxNumOfTimeSlots
                    };
        }

        public override System.Windows.Input.ICommand RegisterCommand
        {
            get
            {
                // A new command is built on each read. Its condition checks that both directions
                // are legal, but it is re-queried only when IsRegistrationEnabled changes.
                return
                    ActionCommand.When(() =>IsRegistrationEnabled && m_bts != null && m_cpe != null && TimeSlotMonitorData != null 
                    && TimeSlotMonitorData.IsTimeSlotsValueLegal && ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).
                        IsTimeSlotsULValueLegal).Do(Register).
                        RequeryOnPropertyChanged(this,"IsRegistrationEnabled");
            }
        }

        protected override void OnActivate()
        {
            base.OnActivate();

            // Service category ids are 1-based: id 3 reads index 2 and needs at least 3
            // categories. Id 0, or an id beyond the list, leaves the name unset.
            if (!IsRegisterWindow &&
                IsInRadiusMode &&
                m_cpe.ServiceCategoryId > 0 &&
                m_bts.HsuCategories.ServiceCategories.Count > m_cpe.ServiceCategoryId - 1)
            {
                IServiceCategory hsuCat = m_bts.HsuCategories.ServiceCategories[m_cpe.ServiceCategoryId - 1];
                ServiceCategoryName = hsuCat.CategoryName;
            }
        }

        public string ServiceCategoryName
        {
            get { return _serviceCategoryName; }
            set
            {
                _serviceCategoryName = value;
                NotifyOfPropertyChange(() => ServiceCategoryName);
            }
        }

        public override void Register()
        {
            ValidationEnabled = true;
            if (IsErrorOnPage)
                return;

            // if number of time slots is 10 or less
            if ((TimeSlotMonitorData.TimeSlotsSelectionValue <= 10
                 || ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).TimeSlotsSelectionValueUL <= 10) &&
                m_cpe.Antenna.IsReAlignmentOnStartupEnabled &&
                MessageBoxViewModel.Show("Automatic Realignment is disabled if there are fewer than 10 timeslots",
                                         "Registration", MessageBoxButton.OKCancel) == MessageBoxResult.Cancel)
                return;

            RemoveTimers();

            // This replaces the base Register rather than extending it, adding the uplink count
            // and the residential shortcut.
            if (IsEvaluationInProcess)
            {
                SetStopEvaluation(
                    e =>
                        {
                            if (e == null || e.Error != null)
                            {
                                System.Diagnostics.Trace.WriteLine("ERROR: Callback received with an Error.");

                                MessageBoxViewModel.Show("Set command to stop Evaluation process is failed.",
                                                         DisplayName, MessageBoxButton.OK, MessageBoxImage.None);
                            }
                            else
                            {
                                IsEvaluationInProcess = false;

                                // DownLink 0 or less means an unregistered CPE, which needs the
                                // full register command.
                                if (m_cpe.NumOfResources.DownLink <= 0)
                                {
                                    PerformSetOperation();
                                }
                                else
                                {
                                    ChangeCpeParameters(false);
                                }
                            }
                        }
                    );
            }
            else if (IsHsuResidential)
            {
                // Residential units never evaluate, so they send the register command directly,
                // even when already registered, and never reach ChangeCpeParameters.
                PerformSetOperation();
            }
            else
            {
                ChangeCpeParameters(false);
            }
        }

        private void PerformSetOperation()
        {
            // Formatted once as "latitude,longitude" in invariant culture and reused on later
            // attempts.
            if (_geoLocation == null && m_cpe.GeoInformation != null)
            {
                _geoLocation = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", m_cpe.GeoInformation.DeviceLatitude,
                                             m_cpe.GeoInformation.DeviceLongitude);
            }

            // The same register command as the base class, plus NumOfTSUL taken from the uplink
            // selection.
            DeviceMonitorViewModelBase.SetOperation(m_bts, SetRegisterCallback,
                                                    new BLConsts.CpeOperationCmd()
                                                        {
                                                            Operation = GlobalConsts.CpeOperation.Register,
                                                            MacAddress = m_cpe.Product.MacAddress ?? String.Empty,
                                                            AntTxMode = GetAntennaTxMode(),
                                                            MirUL =
                                                                (int)MaximumInformationRate.CurrentMIRUpLink,
                                                            MirDL =
                                                                (int)MaximumInformationRate.CurrentMIRDownLink,
                                                            NumOfTS = TimeSlotMonitorData.TimeSlotsSelectionValue,
                                                            NumOfTSUL =
                                                                ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData
                                                                    ).TimeSlotsSelectionValueUL,
                                                            Name = CpeName,
                                                            Location = Location,
                                                            GeoLocation = _geoLocation,
                                                            Parameter = 1
                                                        }
                );
        }

        protected override void GetTimeSlotsCallback(AsyncResponceEventArgs<IList<ITimeSlot>> e)
        {
                // The reply is used without a null or error check, and the same list backs both
                // TimeSlots and the selection model.
                TimeSlots = e.Responce;

                TimeSlotMonitorData.TimeSlots = TimeSlots;
                // Both directions report to the same handler, which RemoveTimers later detaches.
                TimeSlotMonitorData.TimeSlotsSelectionValueChanged += ResourcesDataValueChanged;
                ((TimeSlotsSelectionDbaViewModel)TimeSlotMonitorData).TimeSlotsSelectionULValueChanged += ResourcesDataValueChanged;

                // if registration window
                if (IsRegisterWindow)
                {
                    // In register mode the selection starts at MinTimeSlotsValue, so that count is
                    // taken from both pools; 20 free downlink slots with a minimum of 1 leave 19
                    // available.
                    TimeSlotMonitorData.AvailableTimeSlots -= TimeSlotMonitorData.MinTimeSlotsValue;
                    ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).AvailableTimeSlotsUL -=
                        TimeSlotMonitorData.MinTimeSlotsValue;
                }
                else
                {
                    // Selecting the CPE's current slots first makes the downlink value assignment
                    // below a no-op, because that setter returns when the index already matches.
                    // As a result, slots the CPE already holds are not deducted from the available
                    // count. First throws if no slot has the CPE's index.
                    TimeSlotMonitorData.SelectedTimeSlot = TimeSlots.First(slot => slot.Index == m_cpe.NumOfResources.DownLink);
                    ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).SelectedTimeSlotUL =
                        TimeSlots.First(slot => slot.Index == m_cpe.NumOfResources.UpLink);
                    TimeSlotMonitorData.TimeSlotsSelectionValue = m_cpe.NumOfResources.DownLink;
                    ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).TimeSlotsSelectionValueUL =
                        m_cpe.NumOfResources.UpLink;
                }
                // Efficient indices are computed at once only when editing; in register mode they
                // wait for evaluation.
                if (!IsRegisterWindow)
                {
                    CalculateLastEfficientValue();
                }
        }

        /// <summary>
        /// Uplink and link-quality changes are written here. The base class then adds downlink and
        /// antenna changes and decides between sending the update and closing.
        /// </summary>
        protected override void ChangeCpeParameters(bool performSet)
        {
            // first, set the TS when it is required
            if (m_cpe.NumOfResources.UpLink != ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).SelectedTimeSlotUL.Index)
            {
                ShowWarningForImproperTtl(
                    ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).SelectedTimeSlotUL.Index,
                    DSDirection.Uplink);
                m_bts.SetAttributeData(MibAttributes.CpeNumberOfTsUp,
                                       ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).SelectedTimeSlotUL.Index,
                                       m_cpe.CpeId);
                performSet = true;
            }

            // Link-quality data is written only when its editor exists, the feature is supported,
            // and there are unsaved edits.
            if (_linkQualityDetection != null && IsLinkQualityDetectionSupported && _linkQualityDetection.IsDirty)
            {
                _linkQualityDetection.SetData();
                performSet = true;
            }

            base.ChangeCpeParameters(performSet);
        }

        protected override void RemoveTimers()
        {
            base.RemoveTimers();
            if (TimeSlotMonitorData != null)
            {
                ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).TimeSlotsSelectionULValueChanged -=
                    ResourcesDataValueChanged;
            }
        }

        /// <summary>
        /// For each direction, finds the first index whose rate equals that of the previous slot;
        /// downloads 10, 20, 30, 30 give index 3. With no repeat the stored index keeps its
        /// previous value, which starts at -1.
        /// </summary>
        protected override void CalculateLastEfficientValue()
        {
            for (var i = 0; i < TimeSlots.Count; i++)
            {
                if (i > 0 && TimeSlots[i].Download == TimeSlots[i - 1].Download)
                {
                    TimeSlotMonitorData.LastEfficientTimeslotIndex = i;
                    break;
                }
            }
            for (var i = 0; i < TimeSlots.Count; i++)
            {
                if (i > 0 && TimeSlots[i].Upload == TimeSlots[i - 1].Upload)
                {
                    ((TimeSlotsSelectionDbaViewModel) TimeSlotMonitorData).LastEfficientTimeslotIndexUL = i;
                    break;
                }
            }
        }

        #region IHaveHelpId Implementation

        /// <summary>
        /// Gets the help id.
        /// </summary>
        /// <value>The help id.</value>
        public string HelpID
        {
            // Full name of the runtime type, e.g.
            // "PelveTro.Dialogs.ViewModels.RegisterCpeDbaViewModel", so a subclass gets its own
            // id.
            get { return GetType().ToString(); }
        }

        #endregion
    }
}
