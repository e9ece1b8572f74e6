/*
 * Builds the set of configuration pages shown for a BTS device, with one page-data helper shared
 * by the base page service and most pages. The constructor creates the fixed pages and inserts
 * optional ones at fixed indexes according to the device's support flags. InitializeFields later
 * adds or removes pages based on values fetched from the device. Activation subscribes to the
 * device state machine, and deactivation unsubscribes through Dispose. An unreachable-device
 * transition closes the session and shows an alert, while every other transition is passed to the
 * channel page.
 */
using System.Windows;
using BraveRo.Dialogs.ViewModels;
using PelveTro.Config.ViewModel;
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;

namespace PelveTro.BTS.ViewModels
{
    using System.Windows.Threading;

    /// <summary>
    /// specific configuration properties of BTS in addition to the generic ones
    /// that exist in parent class <c>DeviceViewModel</c>
    /// </summary>
    internal class BtsConfigurationViewModel : ConfigurationViewModel
    {
        public BtsConfigurationViewModel(IBts device)
            : base(device)
        {
            // One helper instance is created here and handed to the page service and to every page
            // given SharedDataHelper below, so they all read the same fetched data; the EthHss and
            // mobility pages cast it back to BtsPageDataHelper, which holds because it is created
            // as one here.
            _pageDataHelper = new BtsPageDataHelper(device);

            _configurationPagesService.PageDataHelper = _pageDataHelper;

            m_systemPageVM = new SystemConfigViewModel(device);
            m_antennaVM = new TxAntennaHbsViewModel(device);
            m_managementVM = new ManagementViewModel(device, this) {SharedDataHelper = _pageDataHelper};
            m_inventoryVM = new InventoryViewModel(device);
            m_securityVM = new SecurityViewModel(device) {SharedDataHelper = _pageDataHelper};
            m_dateAndTime = new DateAndTimeViewModel(device);
            var ethernetViewModel = new EthernetViewModel(device);
            ethernetViewModel.SharedDataHelper = _pageDataHelper;
            m_ethernet = ethernetViewModel;
            // High-resolution products get ChannelHrViewModel and others get ChannelViewModel;
            // both receive the same settings, and their CustomAction forwards the page's busy
            // state to this view model's IsBusy.
            if (device.Product.IsHighResolution)
            {
                m_channelVM = new ChannelHrViewModel(device)
                {
                    // BTS Ulc only
                    VisibilitySectorIdView = true,

                    // HR BTS only.
                    IsDelaySensitivityFeatureVisible = true,
                    CustomAction = (newState) =>
                        {
                            IsBusy = newState;
                        },
                    SendCloseOrder = () =>
                        {
                        },
                    SharedDataHelper = _pageDataHelper,
                };
            }
            else
            {
                m_channelVM = new ChannelViewModel(device)
                {
                    // BTS Ulc only
                    VisibilitySectorIdView = true,

                    // HR BTS only.
                    IsDelaySensitivityFeatureVisible = true,
                    CustomAction = (newState) =>
                        {
                            IsBusy = newState;
                        },
                    SendCloseOrder = () =>
                        {
                        },
                    SharedDataHelper = _pageDataHelper,
                };
            }
            m_operations = new OperationsViewModel(device)
            {
                CustomAction = (newState) =>
                {
                    IsBusy = newState;
                },
                SendCloseOrder = () =>
                {
                }
            };

            // The starting order is System(0), Channel, Antenna, Management(3), Inventory,
            // Security, DateAndTime, Ethernet, Operations(8); the inserts below use fixed indexes
            // into this list, so where each page ends up depends on which earlier inserts
            // happened.
            m_activationScreens = new ObservableCollection<PageViewModel>()
            {
                m_systemPageVM,
                m_channelVM,
                m_antennaVM,
                m_managementVM,
                m_inventoryVM,
                m_securityVM,
                m_dateAndTime,
                m_ethernet,
                m_operations,
            };
            // At most one HSS page is added, at index 3 before Management, which shifts Operations
            // to index 9 and raises the count to 10.
            if (device.Support.EthHssSupported)
            {
                m_activationScreens.Insert(3, new EthHssViewModel(device, (BtsPageDataHelper) _pageDataHelper));
            }
            else if (device.Support.HssSupported)
            {
                m_activationScreens.Insert(3, new HssViewModel(device));
            }

            // Index 9 depends on the HSS insert: with it, the list has ten entries and the page
            // lands between Ethernet and Operations; without it, the list has nine entries and the
            // page is appended after Operations.
            if (IsMobilityPageRequired)
            {
                var mobilityPage = new MobilityBtsViewModel(device, (BtsPageDataHelper) _pageDataHelper)
                {
                    SetBusyWaitVal = (a) =>
                              {
                                  IsBusy = a;
                              },
                    ForceRefresh = () => PerformRefresh()
                };
                m_activationScreens.Insert(9, mobilityPage);
            }

            // This page also goes in at index 9, so when the mobility page already sits there the
            // sync page lands in front of it; e.g. with HSS and mobility the tail becomes
            // Ethernet, Sync, Mobility, Operations.
            if (device.SyncService.IsSupported)
            {
                m_activationScreens.Insert(9, new SyncServiceViewModel(device) {SharedDataHelper = _pageDataHelper});
            }

            // Radius needs the support flag and a sector device whose Radius feature is allowed;
            // Count - 1 places the page just before the last page.
            if (device.Support.RadiusSupported && device is IBtsSector && ((IBtsSector) device).Radius.IsFeatureAllowed)
            {
                int index = m_activationScreens.Count - 1;
                m_activationScreens.Insert(index, new RadiusViewModel(device) {SharedDataHelper = _pageDataHelper});
            }
            if (device.Support.IgmpSupported)
            {
                // Count - 2 is taken after any Radius insert, so when Radius was added IGMP lands
                // directly before it, two places from the end.
                int index = m_activationScreens.Count - 2;
                m_activationScreens.Insert(index, new IGMPViewModel(device));
            }
            // Only the pages built so far are marked as configuration pages.
            m_activationScreens.ForEach(a => { a.IsConfig = true; });

            _sMultiAlertManager = IoC.Get<IDataAccess>().DataLayer.GetMultiAlertManager("HBS");

        }

        /// <summary>
        /// Dispose detaches the state-machine handler that OnActivate attached, and this happens
        /// before the base deactivation runs.
        /// </summary>
        protected override void OnDeactivate(bool close)
        {
            Dispose();
            base.OnDeactivate(close);
        }

        protected override void OnActivate()
        {
            AddEvents();
            base.OnActivate();
        }

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            if (m_device.IsAccessible)
            {
                IoC.Get<IDataAccess>().Sector.CheckSectorForBandMismatch();
            }
        }

        private void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            var eventID = (BtsEventID)e.EventID;
            switch (eventID)
            {
                case BtsEventID.DEVICE_UNREACHABLE:
                    {
                        // Unsubscribing and clearing m_device first means later calls, such as
                        // RemoveEvents from Dispose, see a null device and skip the detach.
                        RemoveEvents();
                        m_device = null;
                        var deviceUnreachable = GlobalResource.genMsg_WmuxDeviceUnreachable + System.Environment.NewLine + GlobalResource.DialogWillBeClosed;
                        // The message text is built on the calling thread, while closing the
                        // session and showing the alert are marshalled to the UI thread, in that
                        // order.
                        Dispatch.OnUiThread(() =>
                        {
                            CloseSession();

                            // The configuration window's alert: the unit is unreachable with the configured password.
                            var dialogParams = deviceUnreachable;
                            MessageBoxViewModel.Show(dialogParams, string.Empty, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                        });
                    }
                    break;

                default:
                    // Every transition other than unreachable is forwarded to the channel page,
                    // whichever channel type the constructor created.
                    m_channelVM.StateChanged(sender, e);
                    break;
            }
        }

        private void AddEvents()
        {
            if (m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
            }
        }

        private void RemoveEvents()
        {
            // The m_device check covers the unreachable path, which clears the device before
            // Dispose calls this method again.
            if (m_device != null && m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted -= StateMachineTransitionCompletedHandler;
            }
        }

        /// <summary>
        /// Adds configuration pages that rely on information read from device
        /// The reason is, that in some devices different capabilities are applicable
        /// </summary>
        /// <param name="receivedValues">Fetched from device data</param>
        protected override void InitializeFields(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            // The Advanced page is added only when the fetched global data is present as
            // IGlobalData and mitigation is required; the title check stops repeated calls from
            // adding it twice.
            if (receivedValues.ContainsKey(BLConsts.eConfigPages.GlobalData) &&
                receivedValues[BLConsts.eConfigPages.GlobalData] is IGlobalData &&
                IsMitigationPageRequired(receivedValues))
            {
                if (m_activationScreens.All(a => !a.Name.Equals(GlobalResource.AdvancedPageTitle)))
                {
                    m_activationScreens.Add(new AdvancedViewModel(m_device));
                }
            }

            // The Wi-Fi page needs support and a power mode other than DISABLE; ULC products get
            // the ULC variant, and the title check again prevents duplicates.
            if (m_device.Support.WifiSupported && m_device.Ethernet.WiFiPowerMode != WiFiPowerModes.DISABLE)
            {
                if(m_activationScreens.All(a=>!a.Name.Equals(GlobalResource.WifiPageTitle)))
                {
                    if(m_device.IsUlcProduct)
                    {
                        m_activationScreens.Add(new WifiConfigUlcViewModel(m_device) {SharedDataHelper = _pageDataHelper});
                    }
                    else
                    {
                        m_activationScreens.Add(new WifiConfigViewModel(m_device) {SharedDataHelper = _pageDataHelper});    
                    }
                }
            }

            // This check uses the antenna from the fetched values rather than the device: when BSA
            // mode is unsupported and the antenna is connected, the mobility page added in the
            // constructor is removed, matching the rule in IsMobilityPageRequired.
            if(!m_device.Support.BsaModeSupported && receivedValues.ContainsKey(BLConsts.eConfigPages.ModulesAntenna) 
                && receivedValues[BLConsts.eConfigPages.ModulesAntenna] is IAntenna
                && ((IAntenna)receivedValues[BLConsts.eConfigPages.ModulesAntenna]).AntennaConnectionType == GlobalConsts.eAntennaConnectionType.Connected )
            {
                if(m_activationScreens.OfType<MobilityBtsViewModel>().Any())
                {
                    m_activationScreens.Remove(m_activationScreens.OfType<MobilityBtsViewModel>().First());
                }
            }
            base.InitializeFields(receivedValues);
        }

        /// <summary>
        /// Called when closing window
        /// </summary>
        public override void Dispose()
        {
                RemoveEvents();
                base.Dispose();
        }

        /// <summary>
        /// True only for a sector that is not a NOT_LEGACY HBS, that does not pair unsupported BSA
        /// mode with a connected antenna, and whose BSA operation mode is not DISABLE; any device
        /// that is not a sector gives false.
        /// </summary>
        public bool IsMobilityPageRequired
        {
            get
            {
                var device = m_device as IBtsSector;
                if (device == null) return false;

               
                //Don't show the page on case of HBS that is segment (as opposed to legacy)
                if (device.HbsType == HbsOperationType.NOT_LEGACY)
                    return false;

                if(!device.Support.BsaModeSupported && device.Antenna.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.Connected)
                    return false;

                if(device.GlobalData.BsaOperationMode == BsaOperationModes.DISABLE)
                    return false;

                return true;
            }
        }

        protected override bool IsMitigationPageRequired(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            // This override can only narrow the base decision: a false from the base is returned
            // unchanged.
            if(!base.IsMitigationPageRequired(receivedValues))
            {
                return false;
            }
            var sector = m_device as IBtsSector;

            if(sector!=null && ((IHaveAntenna)m_device).Antenna.FrequencyBandId  > 0)
            {
                // Takes the third and fourth decimal digits of the band id; e.g. id 12015 gives
                // "12015", and Substring(2, 2) is "01", so a ULC-supporting sector gets no
                // mitigation page.
                if(((IHaveAntenna)m_device).Antenna.FrequencyBandId.ToString().Substring(2, 2).Equals("01") && sector.Support.ULCSupported)
                    return false;
            }

            return true;
        }

        private SystemConfigViewModel m_systemPageVM;
        /// <summary>
        /// Typed as PageViewModel so it can hold either channel view model chosen in the
        /// constructor.
        /// </summary>
        private PageViewModel m_channelVM;
        private TxAntennaViewModel m_antennaVM;
        private ManagementViewModel m_managementVM;
        private InventoryViewModel m_inventoryVM;
        private SecurityViewModel m_securityVM;
        private DateAndTimeViewModel m_dateAndTime;
        private OperationsViewModel m_operations;
        private EthernetViewModel m_ethernet;
        private PageDataHelper _pageDataHelper;
    }
}
