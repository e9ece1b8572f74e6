/*
 * Builds the configuration dialog for a CPE device. The constructor puts together an ordered list
 * of page view models, choosing each one from the device's accessibility, type and support flags.
 * InitializeFields later adds Advanced, Wifi or Mobility pages once page data arrives. Most page
 * properties build a new view model on every read, either a full page or an out-of-sync or
 * not-applicable placeholder. OnActivate subscribes to the admin service's disconnection event and
 * the device state machine, and OnDeactivate calls Dispose, which unsubscribes them and cleans
 * backup/restore resources. A detected disconnection closes the dialog on the UI thread after
 * showing a message.
 */
using PelveTro.Config.ViewModel;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using Caliburn.Micro;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using BrireNor.WinForm;
using BraveRo.Dialogs.ViewModels;
using System.Windows;
using System.Windows.Input;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Configuration form view model.
    /// </summary>
    // NOTE!!!: Every screen in PelveTro that uses a view model 
    // MUST be named using the screen name "Configuration Page" followed by "ViewModel", and in the same name space as the screen itself...
    internal class CpeConfigurationViewModel : ConfigurationViewModel
    {
        #region Data members

        /// <summary>
        /// Resolved at the end of the constructor; AddEvents subscribes to its
        /// OnDisconnectionDetected event and RemoveEvents detaches that handler again.
        /// </summary>
        private readonly WmuxDALIntefaces.Services.IAppAdministrationService _appAdminService;

        /// <summary>
        /// The same instance is given as SharedDataHelper to the Management, Security, non-PtP
        /// Ethernet and Wifi pages, so those pages work against one helper object.
        /// </summary>
        private PageDataHelper _pageDataHelper;

        #endregion

        #region Constructor and Destructor

        public CpeConfigurationViewModel(IDevice device)
            : base(device)
        {
             // Must exist before the page list is built, because the ManagementPage, SecurityPage
             // and EthernetPage getters read it while the collection initializer runs.
             _pageDataHelper = new PageDataHelper(device);

            
            // Each property is read once here, so each page is built once, and list order is tab
            // order. Only ChannelPage can return null, so the single Remove(null) that follows
            // clears the one possible gap.
            m_activationScreens = new ObservableCollection<PageViewModel>
                                      {
                                          SystemConfigPage,
                                          ChannelPage,
                                          TxAntennaPage,
                                          ManagementPage,
                                          InventoryPage,
                                          SecurityPage,
                                          DateAndTimePage,
                                          EthernetPage,
                                          OperationsPage
                                      };
            // Remove unnecessary pages
            m_activationScreens.Remove(null);

            // Conditions short-circuit, so the IMobilityDevice cast runs only for an accessible
            // ICpeRemote. Index 7 depends on whether the Channel page survived: with it, Mobility
            // lands before Ethernet (eight pages before Operations); without it, Mobility lands
            // before Operations.
            if (device is ICpeRemote && device.IsAccessible
                && !GlobalMethods.IsResidentialHsu(((IMobilityDevice) device).MobilityTypeInCpe)
                && device.Support.BsaModeSupported
                && device.GlobalData.BsaOperationMode != BsaOperationModes.On)
            {
                // Mobility is relevant only for mobility CPE
                m_activationScreens.Insert(7, MobilityPage);
            }

            // Only pages already in the list are flagged here; pages that InitializeFields adds
            // later are not touched by this line.
            m_activationScreens.ForEach(a => a.IsConfig = true);

            _appAdminService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();

            
            // The alert manager is looked up by the device title that the base class's runtime
            // settings provide.
            _sMultiAlertManager = IoC.Get<IDataAccess>().DataLayer.GetMultiAlertManager(m_runtimeSettings.GetDeviceTitle(m_device));

           
        }

        #endregion

        #region ICommand Members

        /// <summary>
        /// Gets the RestoreConfCommand.
        /// </summary>
        public override System.Windows.Input.ICommand RestoreConfCommand
        {
            get
            {
                // CanExecute comes from IsCongRestoreAvailable; when run, the command asks the
                // base flow to start a "Restore" with false as its second argument.
                return ActionCommand.When(IsCongRestoreAvailable).Do(() => CheckIfPossibleToDoBackupRestoreAndStart("Restore", false));
            }
        }

        /// <summary>
        /// Restore is unavailable on read-only devices and ULC products; every other case allows
        /// it.
        /// </summary>
        private bool IsCongRestoreAvailable()
        {
            if (IsDeviceInReadOnlyMode)
            {
                return false;
            }
            if (m_device.IsUlcProduct)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Function that detects whether to enable or disable the detect backpack button.
        /// </summary>
        /// <returns>
        /// True if the button is enabled and false if the button is disabled
        /// </returns>
        public override bool IsBackupEnabled
        {
            get 
            {
                // A remote device qualifies only when CheckLinkState is true, meaning its link is
                // not in a working state. The ICpe cast runs only when the device is not local,
                // because of short-circuiting.
                return m_device.IsAccessible && !IsDeviceInNewerVersion && (m_device.IsLocal || CheckLinkState((ICpe)m_device));
            }
        }

        public override bool IsRestoreEnabled 
        {
            get
            {
                // Uses exactly the same rule as IsBackupEnabled, so backup and restore always
                // enable together.
                return m_device.IsAccessible && !IsDeviceInNewerVersion && (m_device.IsLocal || CheckLinkState((ICpe)m_device));
            }
        }

        #endregion

        # region Locale Properties

        internal PageViewModel SystemConfigPage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    return new SystemConfigViewModel(m_device);
                }

                // Out-of-sync variant for devices that cannot be reached.
                return new SystemConfigOutOfSyncViewModel(m_device);
            }
        }

        internal PageViewModel ChannelPage
        {
            get
            {
                // A Channel page exists only for Nomadic mobility devices. High-resolution
                // products get the HR page with the delay-sensitivity feature hidden; others show
                // it.
                if (m_device is IMobilityDevice && 
                    BLConsts.MobilityTypes.Nomadic == ((IMobilityDevice)m_device).MobilityTypeInCpe)
                {
                    if (m_device.Product.IsHighResolution)
                    {
                        return new ChannelHrViewModel(m_device)
                            {
                                VisibilitySectorIdView = true,
                                IsDelaySensitivityFeatureVisible = false
                            };
                    }

                    return new ChannelViewModel(m_device)
                               {
                                   VisibilitySectorIdView = true,
                                   IsDelaySensitivityFeatureVisible = true
                               };
                }

                // Null is stripped from the page list by the constructor.
                return null;
            }
        }

        internal PageViewModel InventoryPage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    return new InventoryViewModel(m_device);
                }

                // The placeholder carries the page name so the tab still shows a title.
                return new NotApplicableViewModel(m_device) { Name = "Inventory" };
            }
        }

        internal PageViewModel ManagementPage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    return new ManagementViewModel(m_device, null)
                               {
                                   SharedDataHelper = _pageDataHelper
                               };
                }

                return new NotApplicableViewModel(m_device) { Name = GlobalResource.frmCnfgMilRTTxt_tpManagement };
            }
        }
        internal PageViewModel TxAntennaPage
        {
            get
            {
                if (m_device.IsAccessible == false)
                {
                    // Unlike most pages, an unreachable device gets a dedicated out-of-sync Tx &
                    // Antenna page instead of NotApplicableViewModel.
                    return new TxAntennaOutOfSyncViewModel(m_device) { Name = "Tx & Antenna" };
                }

                return new TxAntennaViewModel(m_device);
            }
        }

        internal PageViewModel SecurityPage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    return new SecurityViewModel(m_device) { SharedDataHelper = _pageDataHelper };
                }

                return new NotApplicableViewModel(m_device) { Name = "Security" };
            }
        }

        internal PageViewModel DateAndTimePage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    return new DateAndTimeViewModel(m_device);
                }

                return new NotApplicableViewModel(m_device) { Name = "Date & Time" };
            }
        }

        internal PageViewModel EthernetPage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    // PtP CPEs get their own Ethernet page, and that page does not receive the
                    // shared helper.
                    if (!(m_device is ICpePtp))
                    {
                        return new CpeEthernetViewModel(m_device) { SharedDataHelper = _pageDataHelper };
                    }
                    return new CpeEthernetPtPViewModel(m_device);
                }
                return new CpeEthernetOutOfSyncViewModel(m_device);
            }
        }

        internal PageViewModel MobilityPage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    // The Gen4 page needs Gen4 support on both this CPE and the sector's BTS;
                    // otherwise the standard mobility page is used.
                    if ((m_device is ICpeRemote)
                        && m_device.Support.Gen4Supported
                        && IoC.Get<IDataAccess>().Sector.Bts.Support.Gen4Supported)
                    {
                        return new MobilityCpeGen4ViewModel(m_device);
                    }

                    return new MobilityCpeViewModel(m_device);
                }

                return new NotApplicableViewModel(m_device) { Name = "Mobility" };
            }
        }

        internal PageViewModel OperationsPage
        {
            get
            {
                if (m_device.IsAccessible)
                {
                    // The Operations page can toggle this dialog's IsBusy through CustomAction and
                    // ask it to close through SendCloseOrder.
                    return new OperationsViewModel(m_device)
                               {
                                   CustomAction = delegate(bool newState) { IsBusy = newState; },
                                   SendCloseOrder = TryCloseWindow
                               };
                }
                 return new NotApplicableViewModel(m_device) {Name = "Operations"};
            }
        }
        #endregion

        #region Protected and Private Members

        /// <summary>
        /// Raises the OnDeactivate event when it is safe to do so..
        /// </summary>
        /// <param name="close"> A value indicating whether or not the screen is being closed.</param>
        protected override void OnDeactivate(bool close)
        {
            // Runs on every deactivation, not only on close, because the close flag is ignored;
            // OnActivate re-subscribes through AddEvents, so subscriptions stay paired.
            Dispose();
            base.OnDeactivate(close);
        }

        protected override void OnActivate()
        {
            AddEvents();
            base.OnActivate();
        }

        private void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            // Only a LinkDisconnection event closes the dialog; every other transition is ignored.
            var eventType = (CpeRemoteEventID)e.EventID;
            if (eventType == CpeRemoteEventID.LinkDisconnection)
            {
                // Closing is queued on the UI thread because the state machine can raise this
                // event from another thread.
                System.Windows.Threading.Dispatch.BeginOnUiThread(() => CloseCurrentView(GlobalResource.genMsgLinkDisconnectionDetected));
            }
        }

        private void AddEvents()
        {
            _appAdminService.OnDisconnectionDetected += AppAdminServiceOnDisconnectionDetected;
            // The state machine is observed only for accessible devices. RemoveEvents detaches
            // without the accessibility test, which is harmless because removing a handler that
            // was never added does nothing for a C# event.
            if ((m_device != null) && m_device.IsAccessible && (m_device.StateMachine != null))
            {
                m_device.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
            }
        }

        private void AppAdminServiceOnDisconnectionDetected()
        {
            // Busy is cleared at once, before the close is queued on the UI thread.
            IsBusy = false;
            System.Windows.Threading.Dispatch.BeginOnUiThread(() => CloseCurrentView(GlobalResource.genMsg_WmuxDeviceUnreachable));            
        }

        private void RemoveEvents()
        {
            if ((m_device != null) && (m_device.StateMachine != null))
            {
                m_device.StateMachine.TransitionCompleted -= StateMachineTransitionCompletedHandler;
            }

            _appAdminService.OnDisconnectionDetected -= AppAdminServiceOnDisconnectionDetected;
        }

        /// <summary>
        /// Adds pages that depend on received page data. Each addition is guarded by a name check,
        /// so repeated calls do not duplicate pages, and the base implementation runs after the
        /// list has been adjusted.
        /// </summary>
        protected override void InitializeFields(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            if (receivedValues != null)
            {
                if (m_device.Support.AsymmetricSupported
                    && receivedValues.ContainsKey(BLConsts.eConfigPages.GlobalData)
                    && receivedValues[BLConsts.eConfigPages.GlobalData] is IGlobalData 
                    && IsMitigationPageRequired(receivedValues))
                {
                    // The Advanced page is added at most once, matched by its title.
                    if (!m_activationScreens.Any(a => a.Name.Equals(GlobalResource.AdvancedPageTitle)))
                    {
                        m_activationScreens.Add(new AdvancedViewModel(m_device));
                    }
                }
            }

            if (m_device.Support.WifiSupported
                && m_device.Ethernet.WiFiPowerMode != WiFiPowerModes.Off)
            {
                if (!m_activationScreens.Any(a => a.Name.Equals(GlobalResource.WifiPageTitle)))
                {
                    // ULC products get the ULC Wifi page; mobility devices get no Wifi page; all
                    // others get the standard one.
                    if (m_device.IsUlcProduct)
                    {
                        m_activationScreens.Add(new WifiConfigUlcViewModel(m_device) {SharedDataHelper = _pageDataHelper});
                    }
                    else if (!(m_device is IMobilityDevice && ((IMobilityDevice)m_device).IsMobilityDevice))
                    {
                        //Wifi mobility is currently not supported
                        m_activationScreens.Add(new WifiConfigViewModel(m_device) { SharedDataHelper = _pageDataHelper });
                    }
                }
            }

            // In case device is not BSA - configure Mobility screen according to the antenna connection type
            if (m_device is ICpeRemote
                && !m_device.Support.BsaModeSupported && receivedValues != null
                && receivedValues.ContainsKey(BLConsts.eConfigPages.Antenna)                
                && receivedValues[BLConsts.eConfigPages.Antenna] is IAntenna)
            {                
                // The antenna model comes from the received values, not from the device, and the
                // type checks above make this cast valid.
                var antennaType = ((IAntenna) receivedValues[BLConsts.eConfigPages.Antenna]).AntennaConnectionType;

                // Mobility goes in at the same index 7 used by the constructor; the duplicate
                // guard compares page names with GlobalResource.NomadicPageName.
                if (m_device.Support.MobilitySupported && antennaType != GlobalConsts.eAntennaConnectionType.IntegratedAntenna)
                {
                    if (!m_activationScreens.Any(a => a.Name.Equals(GlobalResource.NomadicPageName)))
                    {
                        m_activationScreens.Insert(7, MobilityPage);
                    }
                }
            }
            base.InitializeFields(receivedValues);
        }

        private void CloseCurrentView(string reason)
        {
            // Events are detached and resources cleaned before m_device is cleared. With m_device
            // null, the Dispose that later runs through OnDeactivate skips the state-machine
            // detach and the resource cleanup.
            RemoveEvents();
            if (m_device is ILinuxBackupRestore)
            {
                ((m_device as ILinuxBackupRestore)).CleanBackupRestoreResources();
            }
            m_device = null;
            
            BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(reason + System.Environment.NewLine + GlobalResource.DialogWillBeClosed, DisplayName,
                                MessageBoxButton.OK,
                                MessageBoxImage.None);
            // Closing deactivates the screen, which triggers OnDeactivate and Dispose.
            TryClose();
        }

        /// <summary>
        /// Returns true when the link is not in a working state. For example, a remote CPE in
        /// Low_Security returns false when the BTS supports dynamic bandwidth allocation, but true
        /// when it does not.
        /// </summary>
        private bool CheckLinkState(ICpe cpe)
        {
            if (cpe is ICpeRemote && IoC.Get<IDataAccess>().Sector.Bts.Support.DynamicBandwidthAllocation)
            {
                return (cpe.LinkState != BLConsts.eCpeStates.Online &&
                       cpe.LinkState != BLConsts.eCpeStates.Low_Power &&
                       cpe.LinkState != BLConsts.eCpeStates.Low_Security);
            }
            else
            {
                return (cpe.LinkState != BLConsts.eCpeStates.Online &&
                        cpe.LinkState != BLConsts.eCpeStates.Low_Power);
            }
        }

        /// <summary>
        /// Narrows the base rule: the mitigation page also needs a recognized radar DFS type and
        /// must not be a ULC-supported CPE whose antenna band matches the check below.
        /// </summary>
        protected override bool IsMitigationPageRequired(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            if (!base.IsMitigationPageRequired(receivedValues))
            {
                return false;
            }

            if (!IsRadarsRecognized(((IGlobalData)receivedValues[BLConsts.eConfigPages.GlobalData]).DfsType))
            {
                return false;
            }

            // Hide Asymmetric page for ULC products
            var cpe = m_device as ICpe;
            if (cpe != null && ((IHaveAntenna)m_device).Antenna.FrequencyBandId > 0)
            {
                var antennaFreqBandStr = ((IHaveAntenna)m_device).Antenna.FrequencyBandId.ToString();
                // The band id is read as a decimal string and its third and fourth characters are
                // compared; for example, 1201 gives "1201".Substring(2, 2) = "01", which hides the
                // page when ULC is supported.
                if (antennaFreqBandStr.Substring(2, 2).Equals("01")
                    && ((ISupportCpe)cpe.Support).ULCSupported)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Proactive buffer cleanup
        /// </summary>
        public override void Dispose()
        {
            // Also reached through OnDeactivate, so detaching events and cleaning backup/restore
            // resources happen on every deactivation before the base class disposes.
            RemoveEvents();
            if (m_device is ILinuxBackupRestore)
            {
                ((ILinuxBackupRestore) m_device).CleanBackupRestoreResources();
            }
            base.Dispose();           
        }
        #endregion  
    }
}
