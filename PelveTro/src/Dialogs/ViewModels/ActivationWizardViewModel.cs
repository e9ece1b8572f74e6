/*
 * Runs a six-page activation wizard for one device, with m_index marking the current page in an
 * ordered list built by the constructor. When the view loads, it requests the device's radio
 * parameters and hands the returned dictionary to every page as initial values. Next validates the
 * current page through ManagePage. That page writes its dirty values, and ProceedFunction advances
 * once the reply arrives. On the last page, GoToNextPage sets the operation mode to activated and
 * sends the activation request instead, and the reply either closes the wizard or shows an error.
 * Property changes on the channel and antenna pages set IsValid back to true, which re-enables
 * Next.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Input;
using Bindable.Linq;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    internal partial class ActivationWizardViewModel : Conductor<IScreen>.Collection.OneActive
    {
        # region Constants

        /// <summary>
        /// These are positions in m_activationScreens; Next, Previous and CheckMonitorNeeded switch
        /// on them, so changing the list order in the constructor means changing these values too.
        /// </summary>
        private const int PREFACE_PAGE = 0;
        private const int SYSTEM_PAGE = 1;
        private const int MANAGEMENT_PAGE = 2;
        private const int CHANNEL_PAGE = 3;
        private const int ANTENNA_PAGE = 4;
        private const int FINISH_PAGE = 5;

        # endregion Constants

        #region Fields

        private PageViewModel _currentPage;
        private PrefaceViewModel m_prefaceVM;
        private SystemViewModel m_systemPageVM;
        private ManagementViewModel m_managementVM;

        private PageViewModel m_channelVM;

        private TxAntennaViewModel m_antennaVM;
        private FinishViewModel m_finishVM;
        
        /// <summary>
        /// NextCommand's can-execute reads this, so it starts true to allow leaving the preface
        /// page.
        /// </summary>
        private bool _isValid = true;

        private IDevice m_device;
        private IRuntimeSettings _settings;
        /// <summary>
        /// Index of the shown page in m_activationScreens, kept within 0..Count-1 by IncIndex and
        /// DecIndex; CurrentPage is reassigned from it after every move.
        /// </summary>
        private int m_index;

        private readonly List<PageViewModel> m_activationScreens;
        private bool m_previousVisibility;
        private string m_nextContent;
        private bool m_isBusy;

        #endregion Fields

        #region Properties

        /// <summary>
        /// Set true before each device request (OnViewLoaded, ManagePage) and cleared at the start
        /// of the matching reply handler.
        /// </summary>
        public bool IsBusy
        {
            get
            {
                return m_isBusy;
            }
            set
            {
                m_isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        public bool PreviousVisibility
        {
            get { return m_previousVisibility; }
            set
            {
                m_previousVisibility = value;
                NotifyOfPropertyChange(() => PreviousVisibility);
            }
        }

        public string NextContent
        {
            get { return m_nextContent; }
            set
            {
                m_nextContent = value;
                NotifyOfPropertyChange(() => NextContent);
            }
        }

        public PageViewModel CurrentPage
        {
            get
            {
                return _currentPage;
            }
            set
            {
                _currentPage = value;
                NotifyOfPropertyChange(() => CurrentPage);
            }
        }

        public bool IsValid
        {
            get { return _isValid; }
            set
            {
                _isValid = value;
                NotifyOfPropertyChange(() => IsValid);
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                // The predicate always returns true, so Cancel is never disabled.
                return ActionCommand<Object>.When(a => true).Do(a => Cancel());
            }
        }

        public ICommand NextCommand
        {
            get
            {
                return ActionCommand.When(() => IsValid).Do(Next);
            }
        }

        #endregion
        public ActivationWizardViewModel(IDevice device)
        {
            m_index = 0;
            var sharedHelper = new BtsPageDataHelper(device);
            m_device = device;

            m_prefaceVM = new PrefaceViewModel(device);
            m_systemPageVM = new SystemViewModel(device);
            m_managementVM = new ManagementViewModel(device)
            { SharedDataHelper = sharedHelper };

            m_antennaVM = new TxAntennaHbsViewModel(device);
            m_finishVM = new FinishViewModel(device);
            // The channel page type depends on the product's IsHighResolution flag; both variants
            // hide the sector id and delay-sensitivity controls in the wizard.
            m_channelVM = ((IProduct)device.Product).IsHighResolution ?
                (ChannelBase)new ChannelHrViewModel(device)
                {
                    VisibilitySectorIdView = false,
                    IsDelaySensitivityFeatureVisible = false
                } :
                new ChannelViewModel(device)
                {
                    VisibilitySectorIdView = false,
                    IsDelaySensitivityFeatureVisible = false
                };
            // The order here must match the page constants above.
            m_activationScreens = new List<PageViewModel>
            {
                m_prefaceVM, m_systemPageVM, m_managementVM, m_channelVM, m_antennaVM, m_finishVM
            };

            // Every page is flagged as not being in configuration mode.
            m_activationScreens.ForEach(a => a.IsConfig = false);

            // CurrentPage is set now, but ActivateItem is only called once the radio parameters
            // arrive in AsyncReplyRecieved.
            CurrentPage = m_activationScreens[0];

            PreviousVisibility = false;

            NextContent = GlobalResource.wizardTxtNext;

            // Resolved from the Caliburn IoC container; it supplies the device title for the
            // header and for the activation error message.
            _settings = IoC.Get<IRuntimeSettings>();
        }

        # region Methods



        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            DisplayName = string.Format(GlobalResource.wizardTxtHeader, _settings.GetDeviceTitle(m_device));
            IsBusy = true;
            m_device.GetDataRequest(BLConsts.eMPBLInterrupts.GetRadioParams,
                AsyncReplyRecieved);
        }

        protected override void OnActivate()
        {
            AddEvents();
            base.OnActivate();
        }

        protected override void OnDeactivate(bool close)
        {
            RemoveEvents();
            base.OnDeactivate(close);
        }

        /// <summary>
        /// Any of these three channel properties changing makes Next available again; nothing here
        /// sets IsValid to false.
        /// </summary>
        private void ChannelVMPropertyChangedHandler(Object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("OperationChannelView") ||
                e.PropertyName.Equals("OtherChannelCurrentView") ||
                e.PropertyName.Equals("IsACSEnabled"))
            {
                IsValid = true;
            }
        }

        private void AntennaVmOnPropertyChanged(Object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("AntennaTypeView"))
            {
                IsValid = true;
            }
        }

        /// <summary>
        /// IsBusy is cleared first so a failed or unexpected reply still unblocks the view; in
        /// those cases the pages get no initial values and no item is activated.
        /// </summary>
        private void AsyncReplyRecieved(AsyncResponceEventArgs<IUIResponse> e)
        {
            IsBusy = false;

            if (e == null || e.Error != null)
                return;
            var resevedValues = e.Responce.DataObject as Dictionary<BLConsts.eConfigPages, IModel>;
            if (resevedValues == null)
                return;
            InitializeFields(resevedValues);
            ActivateItem(m_activationScreens[0]);
        }

        /// <summary>
        /// A transport error and a non-noError SNMP status show the same message and leave the
        /// wizard open; only a noError status closes it.
        /// </summary>
        internal void BtsActivationCallBack(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                //alert about failed update
                MessageBoxViewModel.Show(String.Format(GlobalResource.ActivationFalied, _settings.GetDeviceTitle(m_device)),
                    DisplayName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return;
            }
            if (e.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.noError)
            {
                TryClose();
            }
            else
            {
                //alert
                MessageBoxViewModel.Show(String.Format(GlobalResource.ActivationFalied, _settings.GetDeviceTitle(m_device)),
                    DisplayName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
            }
        }

        /// <summary>
        /// With no response object there is nothing to record, so it advances directly. With a
        /// noError status, the current page first stores its edited values as its new initial ones.
        /// Any other status leaves the wizard on the same page with IsBusy cleared.
        /// </summary>
        internal void ProceedFunction(AsyncResponceEventArgs<IUIResponse> e)
        {
            IsBusy = false;
            if (e == null || e.Error != null)
            {
                Trace.WriteLine("ERROR: Callback received with an Error.");
                return;
            }
            if (e.Responce == null)
            {
                GoToNextPage();
                return;
            }
            if (e.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.noError)
            {
                 m_activationScreens[m_index].UpdateInitialValues();
                GoToNextPage();
            }
        }

        private void GoToNextPage()
        {
            try
            {
                // Proceeding from the finish page (index 5 of 6) sends the activation request
                // rather than moving on.
                if (m_index == m_activationScreens.Count - 1)
                {
                    ActivateBTS();
                    return;
                }

                IncIndex();
                // This is called after the increment so the monitor logic sees the destination
                // page.
                CheckMonitorNeeded(m_index, true);
                if (m_index == FINISH_PAGE)
                    UpdateFinishPage();
                CurrentPage = m_activationScreens[m_index];
                // The Next button's enabled state now follows the newly shown page's own validity.
                IsValid = CurrentPage.IsValid;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Examples: forward onto index 4 starts the antenna monitor, forward onto 5 stops it, and
        /// back onto 3 stops it. Back from 5 onto 4 matches no branch and leaves it as is.
        /// </summary>
        private void CheckMonitorNeeded(int nextIndex, bool isNext)
        {
            if (isNext && nextIndex == ANTENNA_PAGE)
            {
                m_device.StartConfigMonitor(BLConsts.eConfigPages.AntennaTx);
            }
            else if (!isNext && nextIndex != ANTENNA_PAGE)
            {
                m_device.StopConfigMonitor(BLConsts.eConfigPages.AntennaTx);
            }
            else if (isNext && nextIndex == FINISH_PAGE)
            {
                m_device.StopConfigMonitor(BLConsts.eConfigPages.AntennaTx);
            }
        }

        private void InitializeFields(Dictionary<BLConsts.eConfigPages, IModel> reseavedValues)
        {
            // Every page receives the same dictionary and picks out its own entry.
            m_activationScreens.ForEach(a => a.InitialValues = reseavedValues);
        }

        /// <summary>
        /// From the preface page, the default branch does nothing. Going back from the system page
        /// hides Previous, since the preface is next. Going back from the finish page restores the
        /// Next label. The page being left refreshes its fields before the index moves.
        /// </summary>
        public void Previous()
        {
            switch (m_index)
            {
                case SYSTEM_PAGE:
                    PreviousVisibility = false;
                    break;
                case FINISH_PAGE:
                    NextContent = GlobalResource.wizardTxtNext;
                    break;
                case MANAGEMENT_PAGE:
                case CHANNEL_PAGE:
                case ANTENNA_PAGE:
                    break;
                default:
                    return;
            }
            CurrentPage.RefreshFieldsValues();
            DecIndex();
            CheckMonitorNeeded(m_index, false);
            CurrentPage = m_activationScreens[m_index];
        }

        /// <summary>
        /// ManagePage returning true only means the save step has started; the page actually
        /// changes later in ProceedFunction. The antenna branch returns early on validation errors
        /// so the label and Previous stay unchanged.
        /// </summary>
        private void Next()
        {
            switch (m_index)
            {
                case PREFACE_PAGE:
                    if (ManagePage(m_index))
                        PreviousVisibility = true;
                    break;
                case SYSTEM_PAGE:
                    ManagePage(m_index);
                    break;
                case MANAGEMENT_PAGE:
                    ManagePage(m_index);
                    break;
                case CHANNEL_PAGE:
                    ManagePage(m_index);
                    break;
                case ANTENNA_PAGE:
                    if (!ManagePage(m_index))
                        return;
                    NextContent = GlobalResource.wizardTxtActivated;
                    PreviousVisibility = false;
                    break;
                case FINISH_PAGE:
                    ManagePage(m_index);
                    break;
            }
        }

        public void Cancel()
        {
            TryClose();
        }

        /// <summary>
        /// Runs the same save-and-advance step as Next, without the per-page label and visibility
        /// changes.
        /// </summary>
        public void Done()
        {
            ManagePage(m_index);
        }

        /// <summary>
        /// Turning on validation lets the page show its errors. If any error exists, nothing is
        /// sent and false is returned. Otherwise, a dirty page writes its changes with
        /// ProceedFunction as the callback, and a clean page calls ProceedFunction at once with an
        /// empty args object.
        /// </summary>
        private bool ManagePage(int index)
        {
            CurrentPage.ValidationEnabled = true;
            if (CurrentPage.IsErrorOnPage)
                return false;
            IsBusy = true;
            if (CurrentPage.IsPageDirty)
                CurrentPage.SetDirtyAttributes(ProceedFunction);
            else
                ProceedFunction(new AsyncResponceEventArgs<IUIResponse>());
            return true;
        }

        private void ActivateBTS()
        {
            // The mode attribute is set before the activation request is issued; the reply goes to
            // BtsActivationCallBack.
            m_device.SetAttributeData(MibAttributes.BtsOpMode, (int)BLConsts.eBTSOperationModeValues.Activated);
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.BtsActiv, BtsActivationCallBack);
        }

        private void DecIndex()
        {
            if (m_index > 0)
                m_index--;
        }

        private void IncIndex()
        {
            if (m_index < m_activationScreens.Count - 1)
                m_index++;
        }

        # endregion Methods

        /// <summary>
        /// Subscribed in OnActivate and removed in OnDeactivate, so the handlers are attached only
        /// while the wizard is active.
        /// </summary>
        private void AddEvents()
        {
            if (m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
            }
            // Both the standard and the HR channel page are subscribed through the base page.
            if (m_channelVM != null)
            {
                m_channelVM.PropertyChanged += ChannelVMPropertyChangedHandler;
            }
            if (m_antennaVM != null)
            {
                m_antennaVM.PropertyChanged += AntennaVmOnPropertyChanged;
            }
        }

        private void RemoveEvents()
        {
            if (m_device != null && m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted -= StateMachineTransitionCompletedHandler;
            }
            if (m_channelVM != null)
            {
                m_channelVM.PropertyChanged -= ChannelVMPropertyChangedHandler;
            }
            if (m_antennaVM != null)
            {
                m_antennaVM.PropertyChanged -= AntennaVmOnPropertyChanged;
            }
        }

        /// <summary>
        /// Called when moving onto the finish page, it copies the sector id, channel, bandwidth and
        /// antenna type there as a summary. If the channel page is not the expected type, it
        /// returns after setting only the sector id.
        /// </summary>
        private void UpdateFinishPage()
        {
            m_finishVM.SectorId = m_systemPageVM.SectorIdControl.FullSectorId;

            var channel = String.Empty;
            if (((IProduct)m_device.Product).IsHighResolution)
            {
                var channelVM = m_channelVM as ChannelHrViewModel;
                if (channelVM == null)
                    return;
                channel = channelVM.OperationChannelView.ToString();
                m_finishVM.ChannelBw = channelVM.ChannelBandwidthView.ToString();
            }
            else
            {
                var channelVM = m_channelVM as ChannelViewModel;
                if (channelVM == null)
                    return;
                // When "Other" is selected, the shown channel comes from the free-entry value
                // instead of the selection.
                channel = channelVM.OperationChannelView.Equals("Other") ? channelVM.OtherChannelCurrentView.ToString() : channelVM.OperationChannelView;
                m_finishVM.ChannelBw = channelVM.ChannelBandwidthView.ToString();
            }
            m_finishVM.Channel = channel;
            // The antenna selection is shown by its enum member name.
            m_finishVM.AntennaType = Enum.GetName(typeof(GlobalConsts.eAntennaType), m_antennaVM.AntennaTypeView);
        }     
    }
}
