/*
 * Backs the main screen for a single CPE Direct device. On activation it takes the device from the
 * data access layer and builds the child view models (link info, device data, updates, status bar,
 * GPS) around it, and on deactivation it disposes several of them. Commands open dialogs or run
 * actions on that same device, gated by predicates on whether CpeDirect is present, accessible or
 * in recovery, and on its read-only mode flags under a mask. Software-update data and availability
 * reach the base class through overrides, and user events go to the CPE data layer after a
 * description dialog.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Bindable.Linq.Windows;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Shell.ViewModels
{
    public class MainCpeDirectScreenViewModel : MainScreenBase, IMainScreenPtMpDirect
    {
        private const string USER_EVENT_FEATURE_NAME = "User Event";

        /// <summary>
        /// Mask for IsResetAvailable: reset is offered only when the device's read-only flags share
        /// no bit with this value.
        /// </summary>
        private const eReadOnlyStates RESET_READ_ONLY_STATES = (eReadOnlyStates)73;

        #region Operate Info
        public bool IsCancellationEnabled { get; set; }

        public InterferenceCancellationViewModel Cancellation { get; private set; }

        /// <summary>
        /// The CPE Direct
        /// </summary>
        public ICpeDirectSector CpeDirect { get; private set; }

        /// <summary>
        /// The Sector link information
        /// </summary>
        public SectorInfoCpeDirectViewModel LinkInfo { get; private set; }

        private CpeDirectViewModel _cpeDirectData;
        /// <summary>
        /// The CPE Direct data
        /// </summary>
        public CpeDirectViewModel CpeDirectData
        {
            get { return _cpeDirectData; }
            private set
            {
                // Reference check: assigning the same instance neither calls
                // OnCpeDirectChangedOverride nor raises a notification. A new instance calls the
                // hook with new and old values first, then notifies.
                if (_cpeDirectData == value) return;
                var oldValue = _cpeDirectData;
                _cpeDirectData = value;
                OnCpeDirectChangedOverride(value, oldValue);
                NotifyOfPropertyChange(() => CpeDirectData);
            }
        }

        ///<summary>
        /// The Updates module view model representation
        ///</summary>
        private UpdatesViewModel _updates;
        public UpdatesViewModel Updates
        {
            get { return _updates; }
            // No equality guard here, so every assignment raises a notification, even with the
            // same instance.
            private set
            {
                _updates = value;
                NotifyOfPropertyChange(() => Updates);
            }
        }

        public bool GpsSupport
        {
            get
            {
                // True unless the GPS state is one of the two listed states, so any other state,
                // including unknown ones, counts as supported. CpeDirect must already be set by
                // OnActivate.
                return CpeDirect.GeoInformation.GpsState != GpsStates.EXTERNAL_GPS_NOT_CONNECTED && CpeDirect.GeoInformation.GpsState != GpsStates.EXTERNAL_GPS_STATE_INIT_NOT_EXIST;
            }
        }

        public GpsDataViewModel GpsData { get; private set; }

        /// <summary>
        /// Uses the runtime type's full name, so a subclass gets its own help id rather than this
        /// class's.
        /// </summary>
        public string HelpID { get { return GetType().ToString(); } }
        #endregion
        #region Commands
        public ICommand DiagnosticsCommand
        {
            get
            {
                // Each read of a command property builds a fresh ActionCommand. This one has no
                // When predicate, so it can always run.
                return ActionCommand.Do(()=>
                    {
                        IoC.Get<IWindowManager>().ShowDialog(new GetDiagnosticsViewModel(), null);
                    });
            }
        }

        public ICommand PerformanceMonitorCommand
        {
            get
            {
                return ActionCommand.When(() => CpeDirect != null && CpeDirect.IsAccessible).Do(OpenPerformanceMonitoeWindow);
            }
        }
        public ICommand RecentEventsCommand
        {
            get
            {
                return ActionCommand.When(() => CpeDirect != null && CpeDirect.IsAccessible).Do(ShowRecentEventsWindow);
            }
        }

        public ICommand ActiveAlarmsCommand
        {
            get
            {
                return ActionCommand.When(IsActiveAlarmsAvailable).Do(ShowActiveAlarmsWindow);
            }
        }

        public ICommand ChangeBandCommand
        {
            get
            {
                // Mask test on the read-only flags: 0xFB clears only the bit worth 4. For example,
                // state 4 gives 4 & 0xFB = 0, which enables it, while state 5 gives 1, which
                // disables it.
                return ActionCommand.When(() => CpeDirect != null && CpeDirect.IsAccessible && (((int)CpeDirect.ReadOnlyModeState & 0xFB) == 0))
                                    .Do(()=>
                                             {
                                                 IoC.Get<IWindowManager>().ShowDialog(new ChangeBandViewModel(CpeDirect), null);
                                             });
            }
        }

        public ICommand ConfigureCommand
        {
            get
            {
                return ActionCommand.When(() => CpeDirect != null && CpeDirect.IsAccessible)
                                    .Do(() =>
                {
                    IoC.Get<IWindowManager>().ShowDialog(new CpeDirectConfigurationViewModel(CpeDirect), null);
                });
            }
        }        

        public ICommand ResetCommand
        {
            get
            {
                // Unlike most commands here, this one stays available in RECOVERY status; see
                // IsResetAvailable.
                return ActionCommand.When(() => IsResetAvailable(RESET_READ_ONLY_STATES)).Do(ResetDevice);
            }
        }

        public ICommand SpectrumViewCommand
        {
            get
            {
                return ActionCommand.When(() => CpeDirect != null && CpeDirect.IsAccessible).Do(OpenSpectrumWindow);
            }
        }

        public ICommand AddEventCommand
        {
            get
            {
                // Always enabled; the GPS, monitoring and data-layer checks happen inside
                // StoreUserEventData and report through message boxes.
                return ActionCommand.Do(StoreUserEventData);
            }
        }
        #endregion
        public MainCpeDirectScreenViewModel()
        {
            // Relative path, resolved against the process's current directory when the screen is
            // built. When false, Cancellation is never created and stays null.
            IsCancellationEnabled = File.Exists(@"InterferenceCancellation.bat");
        }

        private void ShowActiveAlarmsWindow()
        {
            // The alarms dialog opens only when Support.VlanSuppoted is set; otherwise the shared
            // "feature not supported" message is shown.
            if (CpeDirect.Support.VlanSuppoted)
                IoC.Get<IWindowManager>().ShowDialog(new ActiveAlarmsViewModel(CpeDirect), null);
            else
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
        }


        private void ShowRecentEventsWindow()
        {
            IoC.Get<IWindowManager>().ShowDialog(new RecentEventsViewModel(CpeDirect),null);
        }

        protected override List<IpCommunityPair> CollectDevicesDataForSwu()
        {
            // The IP comes from settings, not from the device. Each device-derived value falls
            // back to an empty string, UNKNOWN or 0 when CpeDirect or its sub-object is null, so
            // the list is built even before activation.
            string ipAddress = m_settings.IpAddress;
            string serialNumber = CpeDirect != null && CpeDirect.Product != null ? CpeDirect.Product.SerialNumber : string.Empty;
            string freqId = CpeDirect != null && CpeDirect.CurrentBand != null ? CpeDirect.CurrentBand.FreqId : string.Empty;
            GlobalConsts.eCPUId cpuId = CpeDirect != null && CpeDirect.Product != null ? CpeDirect.Product.CpuId : GlobalConsts.eCPUId.UNKNOWN;
            string sectorId = CpeDirect != null ? CpeDirect.SectorId : string.Empty;
            int channelBW = CpeDirect != null && CpeDirect.ChannelManager != null ? CpeDirect.ChannelManager.ChannelBW : 0;

            // Always a single entry, with write community and SNMP v3 credentials from settings
            // and the mode fixed to SnmpV3.
            return new List<IpCommunityPair> { new IpCommunityPair(ipAddress,
                m_settings.ReadWriteCommunity,
                m_settings.SnmpUserName,
                m_settings.SnmpPassword,
                m_settings.AuthenticationMode,
                m_settings.PrivacyMode,
                serialNumber,
                freqId,
                cpuId,
                sectorId,
                channelBW,
                GlobalConsts.SnmpMode.SnmpV3) };
        }

        protected override List<IpCommunityPair> CollectDeviceBaseDataForIndirectSwu()
        {
            // Returns an empty list, so the indirect update path receives no devices from this
            // screen.
            return new List<IpCommunityPair>();
        }

        private void OpenPerformanceMonitoeWindow()
        {
            if (CpeDirect.Support.PmSupported)
                IoC.Get<IWindowManager>().ShowDialog(new PerformanceViewModel(CpeDirect), null);
            else
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
        }

        private void OpenSpectrumWindow()
        {
            if (CpeDirect.Support.SpectrumSupported)
            {
                // The spectrum view comes from the provider with a new WindowKey rather than being
                // built from CpeDirect.
                var viewModel = IoC.Get<ISpectrumStandAloneProvider>().GetSpectrumViewWindow(new WindowKey());

                IoC.Get<IWindowManager>().ShowDialog(viewModel, null);
            }
            else
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
            }
        }
        
        private void ResetDevice()
        {
            // The prompt reads the confirmation text followed by the device name and "?"; anything
            // but Yes cancels.
            if (MessageBoxViewModel.Show(string.Format("{0} {1}?", GlobalResource.genMsg_WmuxRUSure, CpeDirect.Name), m_settings.ManagerName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
            {
                // Passes a one-element list holding only this screen's device.
                Caliburn.Micro.IoC.Get<IDataAccess>().DataLayer.ResetDevice(new List<IDevice>(1) { CpeDirect });
            }
        }

        protected override void ShowHelp()
        {
        }

        
        protected override bool IsSwuAvailable(eReadOnlyStates st)
        {
            // All three conditions must hold: present, accessible, and no read-only flag in common
            // with the mask the base class supplies.
            return CpeDirect != null && CpeDirect.IsAccessible && ((CpeDirect.ReadOnlyModeState & st) == 0);
        }

        protected override bool IsBulkBackupAvailable(eReadOnlyStates readOnlyMode)
        {
            // Ignores the read-only mode argument and always reports bulk backup as available.
            return true;
        }

        private bool IsResetAvailable(eReadOnlyStates st)
        {
            // A device in RECOVERY status qualifies even when not accessible; then the flags must
            // not overlap the mask, e.g. flags that share no bit with RESET_READ_ONLY_STATES give
            // true.
            if (CpeDirect != null && (CpeDirect.IsAccessible || CpeDirect.Status == eBtsStates.RECOVERY))
            {
                return (CpeDirect.ReadOnlyModeState & st) == 0;
            }
            return false;
        }

        protected bool IsActiveAlarmsAvailable()
        {
            // Same presence and accessibility-or-recovery test as reset, but with no read-only
            // flag check.
            return CpeDirect != null && (CpeDirect.IsAccessible || CpeDirect.Status == eBtsStates.RECOVERY);
        }

        protected override void OnActivate()
        {
            // CpeDirect must be assigned first, because every child view model below is built from
            // it.
            CpeDirect = IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect; 
            LinkInfo = new SectorInfoCpeDirectViewModel(CpeDirect);
            CpeDirectData = new CpeDirectViewModel(CpeDirect);
            Updates = new UpdatesViewModel(IoC.Get<IDataAccess>().CpeDataLayer);
            StatusBarData = new MainScreenStatusBarViewModel(CpeDirect);
            GpsData = new GpsDataViewModel(CpeDirect);
            // Cancellation is created only when the constructor found the batch file; otherwise it
            // keeps its earlier value.
            if (IsCancellationEnabled)
            {
                Cancellation = new InterferenceCancellationViewModel();
            }

            // A failed trap catcher init is only logged, so the screen still activates and
            // base.OnActivate still runs.
            try
            {
                IoC.Get<IDataAccess>().MpTrapCatcherManager.Init();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }

            base.OnActivate();
        }

        protected override void OnDeactivate(bool close)
        {
            // Child view models are released before the base deactivation runs, and this happens
            // whether or not close is true.
            Dispose();
            base.OnDeactivate(close);
        }

        /// <summary>
        /// Hook called from the CpeDirectData setter before the change notification, with the new
        /// and previous values.
        /// </summary>
        protected virtual void OnCpeDirectChangedOverride(ObjectViewModel newValue, ObjectViewModel oldValue)
        {
        }

        protected virtual void OnEventsDataOverride(ObjectsListViewModel newValue, ObjectsListViewModel oldValue)
        {
        }

        /// <summary>
        /// Writes the backing fields directly, so the CpeDirectData and Updates setters are
        /// bypassed: no hook call and no change notification. Each object is nulled after disposal,
        /// so a second call is a no-op for it.
        /// </summary>
        private void Dispose()
        {
            if (LinkInfo != null)
            {
                LinkInfo.Dispose();
                LinkInfo = null;
            }
            if (_cpeDirectData != null)
            {
                _cpeDirectData.Dispose();
                _cpeDirectData = null;
            }
            if (_eventsData != null)
            {
                _eventsData.Dispose();
                _eventsData = null;
            }
            if (_updates != null)
            {
                _updates.Dispose();
                _updates = null;
            }
        }

        private void StoreUserEventData()
        {
            // The warning is shown and nothing is stored when GPS is synchronized or when
            // monitoring to file is off.
            if (IsGpsSynchronized || !m_settings.MonitorToFile)
            {
                MessageBoxViewModel.Show(GlobalResource.AddEventWarningMessage, USER_EVENT_FEATURE_NAME);
                return;
            }
            var dataLyer = IoC.Get<IDataAccess>().CpeDataLayer;
            // A null CPE data layer is reported to the user rather than thrown.
            if (dataLyer == null)
            {
                MessageBoxViewModel.Show("Internal error: Wrong data layer", USER_EVENT_FEATURE_NAME);
                return;
            }

            var viewModel = new UserEventDescriptionViewModel();
            IoC.Get<IWindowManager>().ShowDialog(viewModel,null);

            // The event is written only if the user accepted the description dialog; closing it
            // any other way discards the input.
            if (!viewModel.IsUserAccepted)
            {
                return;
            }
         
            dataLyer.AddUserEventToOutput(viewModel.EventData);
        }

        /// <summary>
        /// Reads CpeDirect.GeoInformation with no null check, so it relies on CpeDirect having been
        /// set in OnActivate.
        /// </summary>
        private bool IsGpsSynchronized
        {
            get
            {
                // True when the GpsState is any of the four synchronized states.
                return ((CpeDirect.GeoInformation.GpsState == GpsStates.EXTERNAL_GPS_SYNCHRONIZED)
                       || (CpeDirect.GeoInformation.GpsState == GpsStates.EXTERNAL_GPS_SYNCHRONIZED_GPS_U1)
                       || (CpeDirect.GeoInformation.GpsState == GpsStates.EXTERNAL_GPS_SYNCHRONIZED_GPS_V1)
                       || (CpeDirect.GeoInformation.GpsState == GpsStates.EXTERNAL_GPS_SYNCHRONIZED_GPS_V2));
            }
        }
    }
}
