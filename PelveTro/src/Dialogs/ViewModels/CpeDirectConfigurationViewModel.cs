/*
 * Builds the configuration dialog for a CPE device. The constructor assembles a fixed list of page
 * view models, inserts Ethernet and mobility pages at set positions when the device calls for
 * them, and marks every page as a configuration page. When values arrive from the device,
 * InitializeFields may add advanced, Wi-Fi and mobility pages and then hands on to the base class.
 * While active, the dialog listens for disconnection from the administration service and for
 * state-machine transitions. These handlers are attached on activation and removed on
 * deactivation, on disposal, or when the link drops.
 */
using PelveTro.Config.ViewModel;
using DialogResult = System.Windows.Forms.DialogResult;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Core;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using BraveRo;
using KeyboardMessage = PelveTro.Messages.KeyboardMessage;
using PelveTro.Messages;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Shares m_device, m_activationScreens and m_runtimeSettings with ConfigurationViewModel.
    /// Pages are placed in m_activationScreens by index, so each later insert depends on how many
    /// pages are already present.
    /// </summary>
    class CpeDirectConfigurationViewModel : ConfigurationViewModel
    {
        /// <summary>
        /// Supplies the disconnection event. It is fetched from the service locator at the end of
        /// the constructor, so AddEvents cannot run before construction completes.
        /// </summary>
        IAppAdministrationService _appAdminService;
        /// <summary>
        /// One helper is built per dialog from the device and passed as SharedDataHelper to the
        /// management, security, standard Ethernet and Wi-Fi pages, so they all share it.
        /// </summary>
        PageDataHelper _pageDataHelper;


        #region Page Viewmodel Properies
        /// <summary>
        /// Each page property builds a new view model on every read, so two reads give two separate
        /// pages. The constructor reads each property at most once.
        /// </summary>
        internal PageViewModel MobilityPage
        {
            get
            {
                return new MobilityCpeDirectViewModel(m_device);
            }
        }
        
        internal PageViewModel ChannelPage
        {
            get
            {
                // Standard-resolution products get ChannelViewModel with only the sector ID view
                // shown, and high-resolution products get ChannelHrViewModel. Both hide the
                // delay-sensitivity feature.
                if (m_device.Product.IsHighResolution == false)
                {
                    return new ChannelViewModel(m_device) { VisibilitySectorIdView = true, VisibilityChannelView = false, VisibilityOtherView = false, IsDelaySensitivityFeatureVisible = false };
                }
                else
                {
                    return new ChannelHrViewModel(m_device) { VisibilitySectorIdView = true, IsDelaySensitivityFeatureVisible = false };
                }
            }
        }

        internal PageViewModel SystemPage
        {
            get
            {
                return new SystemConfigViewModel(m_device);
            }
        }

        internal PageViewModel OperationsPage
        {
            get
            {
                // The page reports busy state back through CustomAction, which sets this dialog's
                // IsBusy, and asks for shutdown through SendCloseOrder.
                return new OperationsViewModel(m_device)
                {
                    CustomAction = (newState) =>
                    {
                        IsBusy = newState;
                    },
                    SendCloseOrder = () =>
                    {
                        ShutdownMessage();
                    }
                };
            }
        }

        internal PageViewModel AntennaPage
        {
            get
            {
                return new TxAntennaViewModel(m_device);
            }
        }

        internal PageViewModel ManagementPage
        {
            get
            {
                return new ManagementViewModel(m_device, null) { SharedDataHelper = _pageDataHelper };
            }
        }

        internal PageViewModel InventoryPage
        {
            get
            {
                return new InventoryViewModel(m_device);
            }
        }

        internal PageViewModel SecurityPage
        {
            get
            {
                return new SecurityViewModel(m_device) { SharedDataHelper = _pageDataHelper };
            }
        }

        internal PageViewModel DateAndTimePage
        {
            get
            {
                return new DateAndTimeViewModel(m_device);
            }
        }

        internal PageViewModel EthernetPage
        {
            get
            {
                // Point-to-point CPEs get the PtP Ethernet page without the shared helper, and all
                // others get the standard page with it.
                if (m_device is ICpePtp)
                {
                    return new CpeEthernetPtPViewModel(m_device);
                }
                return new CpeEthernetViewModel(m_device){ SharedDataHelper = _pageDataHelper };
            }
        }
        #endregion

        protected string DeviceUnreachable
        {
            // Joins two resource strings with a line break. The text is shown when the device link
            // drops.
            get { return GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine + GlobalResource.DialogWillBeClosed; }
        }

        public CpeDirectConfigurationViewModel(IDevice device)
            : base(device)
        {
            _pageDataHelper = new PageDataHelper(device);
            
            // Holds eight pages at indexes 0 to 7, with Operations last at 7.
            m_activationScreens = new ObservableCollection<PageViewModel>()
            {
                SystemPage,
                ChannelPage,
                AntennaPage,
                ManagementPage,
                InventoryPage,
                SecurityPage,
                DateAndTimePage,
                OperationsPage
            };
            if (device.Support.AsymmetricSupported)
            {
                // Index 7 places Ethernet just before Operations, which moves to index 8.
                m_activationScreens.Insert(7, EthernetPage);
            }

            // With Ethernet inserted, the list has nine pages and index 8 puts Mobility between
            // Ethernet and Operations. Without it, the list has eight pages and index 8 appends
            // Mobility after Operations.
            if (IsMobilityPageRequired((ICpe)device))
            {
                m_activationScreens.Insert(8, MobilityPage);
            }
            // Runs after both inserts so the optional pages are flagged too. Pages added later in
            // InitializeFields are not touched here.
            m_activationScreens.ForEach(a => { a.IsConfig = true; });
            _appAdminService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();
            // Sets a static field on ConfigurationViewModel. The alert manager, looked up by
            // device title, is therefore shared by every instance of that class and replaced
            // whenever another dialog of this type is built.
            ConfigurationViewModel._sMultiAlertManager = IoC.Get<IDataAccess>().DataLayer.GetMultiAlertManager(m_runtimeSettings.GetDeviceTitle(m_device));
            
        }

        protected override void OnActivate()
        {
            // Handlers attach on each activation and OnDeactivate detaches them through Dispose,
            // so activations and deactivations must pair to avoid a double subscription.
            AddEvents();
            base.OnActivate();
        }

        protected override void OnDeactivate(bool close)
        {
            Dispose();
            base.OnDeactivate(close);
        }

        private void AppAdminServiceOnOnDisconnectionDetected()
        {
           
            // Unsubscribes before clearing m_device, because RemoveEvents needs the device to
            // detach the state-machine handler. Once m_device is null, later RemoveEvents calls
            // from Dispose only detach the service event.
            RemoveEvents();
            m_device = null;
            // The message box and the keyboard-disable message are run through
            // Dispatch.OnUiThread, so they execute on the UI thread.
            Dispatch.OnUiThread(() =>
            {
                MessageBox(DeviceUnreachable, DialogResult.OK);
                Messenger.Default.Send(new KeyboardMessage { KeyboardMessageAction = KeyboardMessageAction.DisableKeyboard });
            });
        }

        private void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            // Only transitions into configuration or diagnostic mode are forwarded. Each page
            // receives the original sender and arguments.
            if ((CpeDirectEventID)e.EventID == CpeDirectEventID.ToConfigurationMode ||
                (CpeDirectEventID)e.EventID == CpeDirectEventID.ToDiagnosticMode)
            {
                m_activationScreens.ForEach(a => a.StateChanged(sender, e));
            }
        }

        private void AddEvents()
        {
            _appAdminService.OnDisconnectionDetected += AppAdminServiceOnOnDisconnectionDetected;

            // Devices without a state machine still get the disconnection handler.
            if (m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
            }
        }

        private void RemoveEvents()
        {
            _appAdminService.OnDisconnectionDetected -= AppAdminServiceOnOnDisconnectionDetected;

            // The null check on m_device covers the disconnection path, where m_device has already
            // been cleared.
            if (m_device != null && m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted -= StateMachineTransitionCompletedHandler;
            }
        }

        protected override void InitializeFields(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            // The conditions are ordered so the GLOBAL entry is known to exist and be IGlobalData
            // before IsMitigationPageRequired casts it. The advanced page is looked up by title,
            // so a repeat call adds no duplicate.
            if (m_device.Support.AsymmetricSupported && receivedValues.ContainsKey(BLConsts.eConfigPages.GLOBAL) && receivedValues[BLConsts.eConfigPages.GLOBAL] is IGlobalData && IsMitigationPageRequired(receivedValues))
            {
                if (!m_activationScreens.Any(a => a.Name.Equals(GlobalResource.AdvancedPageTitle)))
                {
                    m_activationScreens.Add(new AdvancedViewModel(m_device));
                }
            }

            if (m_device.Support.WifiSupported && m_device.Ethernet.WiFiPowerMode != WiFiPowerModes.NoWiFi)
            {
                // Mobile-type mobility devices get no Wi-Fi page. Other devices get the ULC or
                // standard Wi-Fi page, unless a page with the Wi-Fi title already exists.
                if (m_device is IMobilityDevice && (m_device as IMobilityDevice).IsMobilTypeMobile())
                {
                    // do nothing 
                }
                else if (!m_activationScreens.Any(a => a.Name.Equals(GlobalResource.WifiPageTitle)))
                {
                    if (m_device.IsUlcProduct)
                    {
                        m_activationScreens.Add(new WifiConfigUlcViewModel(m_device) { SharedDataHelper = _pageDataHelper });
                    }
                    else
                    {
                        m_activationScreens.Add(new WifiConfigViewModel(m_device) { SharedDataHelper = _pageDataHelper });
                    }
                }
            }
            

            // Adds the mobility page for non-PtP devices without BSA mode when there is an
            // IAntenna entry, mobility support and a non-integrated antenna. This rule never
            // overlaps the constructor's IsMobilityPageRequired, which requires BSA mode support.
            if (!(m_device is ICpePtp) && (!m_device.Support.BsaModeSupported) &&
                receivedValues != null && (receivedValues.ContainsKey(BLConsts.eConfigPages.ANTENNA)) &&
                receivedValues[BLConsts.eConfigPages.ANTENNA] is IAntenna)
            {

                var connectionType = ((IAntenna)receivedValues[BLConsts.eConfigPages.ANTENNA]).AntennaConnectionType;
                if (m_device.Support.MobilitySupported && connectionType != GlobalConsts.eAntennaConnectionType.Integrated)
                {
                    if (!m_activationScreens.Any(a => a.Name.Equals(GlobalResource.NomadicPageName)))
                    {
                        m_activationScreens.Insert(8, MobilityPage);
                    }
                }
            }

            base.InitializeFields(receivedValues);
        }

        /// <summary>
        /// Returns true only for a non-PtP mobility device whose type is neither Nomadic nor
        /// Portable, that supports BSA mode, and whose BSA operation mode is not IP. Each failed
        /// check returns false at once.
        /// </summary>
        private bool IsMobilityPageRequired(ICpe cpe)
        {
            if (cpe is ICpePtp)
            {
                return false;
            }

            var mobilityDevice = cpe as IMobilityDevice;
            if (mobilityDevice == null)
            {
                return false;
            }

            if (mobilityDevice.MobilityTypeInCpe == BLConsts.MobilityTypes.Nomadic ||
                mobilityDevice.MobilityTypeInCpe == BLConsts.MobilityTypes.Portable)
            {
                return false;
            }

            if (!cpe.Support.BsaModeSupported)
            {
                return false;
            }

            if (cpe.GlobalData.BsaOperationMode == BsaOperationModes.IP)
            {
                return false;
            }

            return true;
        }

        protected override bool IsMitigationPageRequired(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            // Extends the base rule in two ways: the DfsType from the GLOBAL entry must have
            // recognized radars, and ULC-capable CPEs in one frequency band are excluded.
            if (!base.IsMitigationPageRequired(receivedValues))
            {
                return false;
            }

            if (!IsRadarsRecognized(((IGlobalData)receivedValues[BLConsts.eConfigPages.GLOBAL]).DfsType))
            {
                return false;
            }
			
            var device = m_device as ICpe;
			
            if (device != null && ((IHaveAntenna)m_device).Antenna.FrequencyBandId > 0)
            {
                // Reads the third and fourth decimal digits of the band ID. For example, 3401
                // gives "01" and, with ULC supported, turns the page off, while 5012 gives "12"
                // and keeps it.
                if (((IHaveAntenna)m_device).Antenna.FrequencyBandId.ToString().Substring(2, 2).Equals("01") &&
                    ((ISupportCpe)device.Support).ULCSupported)
                {
                    return false;
                }
            }
            return true;
        }

        public override void Dispose()
        {
            // Dispose also runs from OnDeactivate, so handlers are detached on every deactivation
            // as well as on disposal.
            RemoveEvents();
            base.Dispose();
        }
    }
}
