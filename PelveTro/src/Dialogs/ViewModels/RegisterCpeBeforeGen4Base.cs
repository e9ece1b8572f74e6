/*
 * Drives a CPE register/edit dialog in which a time-slot count is chosen, evaluated and then
 * applied to the base station. Loading the view requests the base station's resource counts. The
 * reply triggers a request for the CPE's time-slot list, which a derived class receives through
 * GetTimeSlotsCallback and stores in TimeSlots and TimeSlotMonitorData. Evaluate watches the last
 * time slot and starts evaluation; SetEvalCallback then starts the evaluation cycle, and
 * registration is enabled once the last slot reports positive rates. Register stops any running
 * evaluation, then either sends a register operation for an unregistered CPE or writes the changed
 * attributes through ChangeCpeParameters.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.ComponentModel;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Async;
using WmuxCommonCS;
using DataGrid = System.Windows.Controls.DataGrid;
using MessageBox = System.Windows.MessageBox;
using MessageBoxButton = System.Windows.MessageBoxButton;
using MessageBoxImage = System.Windows.MessageBoxImage;
using MessageBoxResult = System.Windows.MessageBoxResult;

namespace PelveTro.Dialogs.ViewModels
{ 
    public abstract class RegisterCpeBeforeGen4Base : RegisterCpeBase
    {
        #region Fields
        
        /// <summary>
        /// Last entry of TimeSlots, subscribed to in Evaluate so that its first positive download
        /// and upload values can enable registration; the handler is detached in
        /// LastTimeSlotPropertyChanged and RemoveTimers.
        /// </summary>
        protected ITimeSlot m_lastTimeSlot;

        /// <summary>
        /// Backing field of TimeSlotMonitorData. It holds the selected slot, the available counts
        /// and the last efficient index, and is disposed in Dispose.
        /// </summary>
        protected TimeSlotsSelectionBase m_timeSlotMonitorData;

        /// <summary>
        /// Backing field of TimeSlots, filled from the CPE's resource reply and cleared in Dispose.
        /// </summary>
        protected IList<ITimeSlot> m_timeSlots;

        #endregion

        #region Methods

        /// <summary>
        /// Receives the list requested from GetResourcesPerCpe in NumberOfTimeSlotsCallback.
        /// Evaluate and the last-efficient calculation read the list through TimeSlots, so an
        /// implementation is expected to assign it there.
        /// </summary>
        protected abstract void GetTimeSlotsCallback(AsyncResponceEventArgs<IList<ITimeSlot>> e);


        #endregion

        #region Properties

        /// <summary>
        /// Number Of Time Slots List
        /// </summary>
        public IList<ITimeSlot> TimeSlots
        {
            get { return m_timeSlots; }
            set 
            {
                m_timeSlots = value;
                // Raises the change notification even when the same list is assigned again, unlike
                // TimeSlotMonitorData.
                NotifyOfPropertyChange(() => TimeSlots);
            }
        }

        /// <summary>
        /// Time Slot Control Data
        /// </summary>
        public TimeSlotsSelectionBase TimeSlotMonitorData
        {
            get { return m_timeSlotMonitorData; }
            set
            {
                // The reference check avoids a repeated notification when the same selection
                // object is reassigned.
                if (m_timeSlotMonitorData == value)
                    return;

                m_timeSlotMonitorData = value;
                NotifyOfPropertyChange(() => TimeSlotMonitorData);
            }
        }

        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        protected RegisterCpeBeforeGen4Base(ICpeRemote cpe)
            : base(cpe)
        {
            // A CPE with no downlink resources is not registered yet, so the dialog opens in
            // register mode. For example, DownLink 0 gives IsRegisterWindow true with registration
            // disabled here, while DownLink 4 opens edit mode with registration enabled at once.
            IsRegisterWindow = m_cpe.NumOfResources.DownLink <= 0;
            IsRegistrationEnabled = !IsRegisterWindow;
        }

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            // Resource counts are requested first, and everything else the dialog loads is chained
            // from NumberOfTimeSlotsCallback, which clears IsBusy.
            m_bts.GetDataRequest(BLConsts.eMPBLInterrupts.BL_MP_NUMBER_OF_RESOURCES,
                                 NumberOfTimeSlotsCallback, 0);
            IsBusy = true;
        }

        private void LastTimeSlotPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only a change of Download is acted on. Upload is read at that moment, so both must
            // already parse as positive numbers.
            if (e.PropertyName.Equals("Download"))
            {
                double d, u;
                // Both values are parsed from their text form. A value that does not parse, or is
                // zero or negative, leaves registration as it was and keeps the handler attached
                // for the next change.
                if (Double.TryParse(m_lastTimeSlot.Download.ToString(), out d))
                    if (Double.TryParse(m_lastTimeSlot.Upload.ToString(), out u) && d > 0 && u > 0 && IsEvaluationInProcess)
                    {
                        // Detaching first makes the enable-and-recalculate step run at most once
                        // per subscription made in Evaluate.
                        m_lastTimeSlot.PropertyChanged -= LastTimeSlotPropertyChanged;
                        IsRegistrationEnabled = true;
                        CalculateLastEfficientValue();
                    }
            }
        }

        protected override void SetEvalCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // A missing or failed reply is only traced: the evaluation flag is unchanged and no
            // cycle starts.
            if (e == null || e.Error != null)
            {
                Trace.WriteLine("ERROR: Callback received with an Error.");
            }
            else
            {
                // The flag is set before the recalculation and cycle start, so that
                // LastTimeSlotPropertyChanged and Register see evaluation as running.
                IsEvaluationInProcess = true;
                CalculateLastEfficientValue();
                TimeSlotMonitorData.RaiseIsExtraAllocatedPropertyChanged();
                StartEvaluationCycle();
            }
        }
       

        private void NumberOfTimeSlotsCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // Without the resource counts the dialog cannot continue, so both a null reply and an
            // error reply show a message and close it.
            if (e == null)
            {
                MessageBoxViewModel.Show(GlobalResource.frmHCTWizardTxt_GeneralError, DisplayName, MessageBoxButton.OK,
                                         MessageBoxImage.None);
                TryClose();
                return;
            }               
            if (e.Error != null)
            {
                MessageBoxViewModel.Show(e.Error.Description, DisplayName, MessageBoxButton.OK, MessageBoxImage.None);
                TryClose();
                return;
            }

            // Antenna mode is refreshed only when both the base station and the CPE support VLAN.
            if (((ISupportMp)m_bts.Support).VlanSuppoted && m_cpe.Support.VlanSuppoted)
            {
                UpdateAntennaMode();
            }

            IsBusy = false;
            // TTL is fetched only for an already registered CPE, and the request passes no
            // callback.
            if (((ISupportMp)m_bts.Support).TtlSupported && !IsRegisterWindow)
            {
                m_bts.GetDataRequest(BLConsts.eMPBLInterrupts.BL_MP_CPE_TTL, null, m_cpe.CpeId);
            }

            // Any other payload type ends the chain here: TimeSlots stays unset and Evaluate skips
            // watching the last slot.
            if (e.Responce.DataObject is INumOfResources)
                m_cpe.GetResourcesPerCpe((INumOfResources) e.Responce.DataObject, GetTimeSlotsCallback);

        }

        /// <summary>
        /// Each setting that differs is written as a MIB attribute and sets performSet. A single
        /// update-parameters request then follows; with nothing changed and performSet false, the
        /// dialog just closes. Overrides write their own attributes first and pass performSet on.
        /// </summary>
        protected virtual void ChangeCpeParameters(bool performSet)
        {
            // first, set the TS when it is required
            if (m_cpe.NumOfResources.DownLink != TimeSlotMonitorData.SelectedTimeSlot.Index)
            {
                // Example: a CPE holding 4 downlink slots with 6 selected gets the downlink TTL
                // warning check, then CpeNumberOfTs = 6.
                ShowWarningForImproperTtl(TimeSlotMonitorData.SelectedTimeSlot.Index, DSDirection.Downlink);
                m_bts.SetAttributeData(MibAttributes.CpeNumberOfTs, TimeSlotMonitorData.SelectedTimeSlot.Index,
                                       m_cpe.CpeId);
                performSet = true;
            }
            // Antenna mode is compared only when the CPE supports VLAN.
            if (m_cpe.Support.VlanSuppoted && m_cpe.Antenna.AntennaTxMode != DesiredAntennaTxMode)
            {
                m_bts.SetAttributeData(MibAttributes.AntennaAirTxMode, (int)DesiredAntennaTxMode, m_cpe.CpeId);
                performSet = true;
            }

            if (performSet)
            {
                m_bts.SetDataRequest(BLConsts.eMPBLInterrupts.BL_MP_UPDATE_PARAMETERS, UpdateParametersCallback);
            }
            else
            {
                TryClose();
            }
        }

        /// <summary>
        /// Detaches the selection-change handler and the last-slot watcher, so no further changes
        /// reach this dialog once Register has started.
        /// </summary>
        protected override void RemoveTimers()
        {
            base.RemoveTimers();
            if (TimeSlotMonitorData != null)
            {
                TimeSlotMonitorData.TimeSlotsSelectionValueChanged -= ResourcesDataValueChanged;
            }
            if (m_lastTimeSlot != null)
                m_lastTimeSlot.PropertyChanged -= LastTimeSlotPropertyChanged;
        }


        public override void Evaluate()
        {
            // Evaluation is disabled while a run is being started; in register mode registration
            // also stays off until the last slot reports rates.
            IsEvaluationEnabled = false;

            if (IsRegisterWindow)
                IsRegistrationEnabled = false;

            if (TimeSlots != null && TimeSlots.Count > 0)
            {
                // A running evaluation is stopped first, without a callback, before the watcher is
                // attached and a new run is set.
                if (IsEvaluationInProcess)
                {
                    SetStopEvaluation(null);
                }

                // Only the last slot in the list is watched for its rates.
                m_lastTimeSlot = TimeSlots[TimeSlots.Count - 1];
                m_lastTimeSlot.PropertyChanged += LastTimeSlotPropertyChanged;
            }

            EvalTableVisibility = true;
            SetEvaluation();
        }

        public override void Register()
        {
            // Validation is switched on before IsErrorOnPage is read, so the page's error state is
            // checked with validation active.
            ValidationEnabled = true;
            if (IsErrorOnPage)
                return;

            // Handlers are removed before any request is sent, so selection or rate changes cannot
            // alter state while registration is in flight.
            RemoveTimers();

            if (IsEvaluationInProcess)
            {
                // Registration continues only inside the stop-evaluation reply. A failed stop
                // shows a message and nothing is sent.
                SetStopEvaluation(
                    e =>
                        {
                            if (e == null || e.Error != null)
                            {
                                Trace.WriteLine("ERROR: Callback received with an Error.");

                                MessageBoxViewModel.Show("Set command to stop Evaluation process is failed.",
                                                         DisplayName, MessageBoxButton.OK, MessageBoxImage.None);
                            }
                            else
                            {
                                IsEvaluationInProcess = false;

                                // DownLink 0 or less means the CPE is not registered, so a full
                                // register operation is sent; otherwise only the changed
                                // parameters are written.
                                if (m_cpe.NumOfResources.DownLink <= 0)
                                {
                                    if (_geoLocation == null && m_cpe.GeoInformation != null)
                                    {
                                        // Built once, only when not already set and geo data
                                        // exists. For numeric coordinates, invariant culture keeps
                                        // the decimal point, so 32.5 and 34.75 give "32.5,34.75"
                                        // even under a culture that writes decimals with a comma.
                                        _geoLocation = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", m_cpe.GeoInformation.DeviceLatitude,
                                                                     m_cpe.GeoInformation.DeviceLongitude);
                                    }

                                    // NumOfTS takes the selected downlink count, Parameter is
                                    // always 1, and a missing MAC address is sent as an empty
                                    // string.
                                    DeviceMonitorViewModelBase.SetOperation(m_bts, SetRegisterCallback,
                                                                            new BLConsts.CpeOperationCmd()
                                                                                {
                                                                                    Operation =
                                                                                        GlobalConsts.CpeOperation.
                                                                                        Register,
                                                                                    MacAddress =
                                                                                        m_cpe.Product.MacAddress ?? String.Empty,
                                                                                    AntTxMode = GetAntennaTxMode(),
                                                                                    MirUL =
                                                                                        (int)
                                                                                        MaximumInformationRate.
                                                                                            CurrentMIRUpLink,
                                                                                    MirDL =
                                                                                        (int)
                                                                                        MaximumInformationRate.
                                                                                            CurrentMIRDownLink,
                                                                                    NumOfTS =
                                                                                        TimeSlotMonitorData.
                                                                                        TimeSlotsSelectionValue,
                                                                                    Name = CpeName,
                                                                                    Location = Location,
                                                                                    GeoLocation = _geoLocation,
                                                                                    Parameter = 1
                                                                                }
                                        );
                                }
                                else
                                {
                                    ChangeCpeParameters(false);
                                }
                            }
                        }
                    );
            }
            else
            {
                // With no evaluation running, the code goes straight to parameter changes, even in
                // register mode.
                ChangeCpeParameters(false);
            }
        }

        protected override void Dispose()
        {
            // Clears the slot list, which the selection model shares, and disposes the selection
            // model after the base cleanup.
            base.Dispose();
            if (m_timeSlots != null)
                m_timeSlots.Clear();
            if (m_timeSlotMonitorData != null)
                m_timeSlotMonitorData.Dispose();     
        }
    }
}
