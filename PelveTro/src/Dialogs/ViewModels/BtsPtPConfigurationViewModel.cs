/*
 * Builds the configuration dialog for a point-to-point base station. The constructor creates one
 * page view model per settings area, adds an Ethernet/HSS or HSS page when the device supports it,
 * and later InitializeFields may append Advanced and WiFi pages once page values arrive.
 * Activation subscribes to the device state machine, and deactivation disposes, which
 * unsubscribes. If a transition reports the device unreachable, the handler detaches, clears the
 * device reference and shows a closing error on the UI thread.
 */
using PelveTro.Config.ViewModel;
using Caliburn.Micro;
using LogoFX.Data;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Threading;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BLConsts = WmuxCommonCS.BLConsts;
using System.Collections.ObjectModel;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("BtsConfigurationView")]
    internal class BtsPtPConfigurationViewModel : ConfigurationViewModel
    {
        private SystemConfigViewModel m_systemPageVM;
        private TxAntennaViewModel m_antennaVM;
        private ManagementViewModel m_managementVM;
        private InventoryViewModel m_inventoryVM;
        private SecurityViewModel m_securityVM;
        private DateAndTimeViewModel m_dateAndTime;
        private OperationsViewModel m_operations;
        private EthernetPtPViewModel m_ethernet;
        private PageDataHelper _pageDataHelper;

        public BtsPtPConfigurationViewModel(IBts device)
            :
            base(device)
        {
            _pageDataHelper = new PageDataHelper(device);
            // The TX ratio and sync state are read once, when the dialog is built, so later device
            // changes are not reflected in this helper.
            var btsPageDataHelper = new BtsPageDataHelper(device) { TxRatio = device.AsymmetricConfig.CurrentRatio, SyncServiceEnabled = IsSyncServiceEnabled(device) };
            // The pages service gets the BTS-specific helper, while _pageDataHelper is a separate
            // instance shared by the management, security and WiFi pages.
            _configurationPagesService.PageDataHelper = btsPageDataHelper;

            m_systemPageVM = new SystemConfigViewModel(device);
            m_antennaVM = new TxAntennaHbsViewModel((device));

            m_managementVM = new ManagementViewModel(device, this) { SharedDataHelper = _pageDataHelper };
            m_inventoryVM = new InventoryViewModel(device);
            m_securityVM = new SecurityViewModel(device) { SharedDataHelper = _pageDataHelper };
            m_dateAndTime = new DateAndTimeViewModel(device);

            m_ethernet = new EthernetPtPViewModel(device);
            // The operations page can switch the dialog's busy indicator and ask the window to
            // close through these callbacks.
            m_operations = new OperationsViewModel(device) { CustomAction = newState => { IsBusy = newState; }, SendCloseOrder = TryCloseWindow };

            m_activationScreens = new ObservableCollection<PageViewModel> { m_systemPageVM, m_antennaVM, m_managementVM, m_inventoryVM, m_securityVM, m_dateAndTime, m_ethernet, m_operations };

            // Index 3 depends on the initializer order above, where Inventory is the fourth item,
            // so reordering that list moves the insertion point.
            if (device.Support.EthHssSupported)
            {
                // Insert Ethernet/HSS(MIMO AntennaId) page before Inventory.
                m_activationScreens.Insert(3, new EthHssViewModel(device, btsPageDataHelper));
            }
            else if (device.Support.HssSupported)
            {
                // Insert HSS(AntennaId) page before Inventory.
                m_activationScreens.Insert(3, new HssViewModel(device));
            }
            // This runs after the optional insert, so the Ethernet/HSS or HSS page is also flagged
            // as a config page.
            m_activationScreens.ForEach(a => a.IsConfig = true);

            _sMultiAlertManager = IoC.Get<IDataAccess>().DataLayer.GetMultiAlertManager(GlobalResource.PtPHbsName);
        }
        
        private static bool IsSyncServiceEnabled(IBts device)
        {
            // Either service being Ready is enough; for example, TcState Ready with SyncEState not
            // Ready still yields true.
            return device.SyncService.TcState == BLConsts.SyncSrvStates.Ready || device.SyncService.SyncEState == BLConsts.SyncSrvStates.Ready;
        }

        public override bool IsBackupEnabled
        {
            get
            {
                // A local device needs only accessibility and a version that is not newer, while a
                // remote one also needs the CPE link to be up as judged by CheckLinkState.
                return m_device.IsAccessible && !IsDeviceInNewerVersion
                    && (m_device.IsLocal || CheckLinkState(IoC.Get<IDataAccess>().PtpDataLayer.Cpe));
            }
        }            

        public override bool IsRestoreEnabled
        {
            get
            {
                // Uses the same rule as IsBackupEnabled, so restore and backup are enabled
                // together.
                return m_device.IsAccessible && !IsDeviceInNewerVersion
                    && (m_device.IsLocal || CheckLinkState(IoC.Get<IDataAccess>().PtpDataLayer.Cpe));
            }
        }   
        public override bool IsBuzzerSupported
        {
            get
            {
                // When the device reports software capabilities that include the buzzer feature,
                // that feature's support flag also decides; otherwise accessibility alone does.
                if (m_device.Support.SwCapabilitySupported && m_device.Support.FeatureExist(SwFeature.HasBuzzerControl))
                {
                    return m_device.Support.FeatureSupported(SwFeature.HasBuzzerControl) && m_device.IsAccessible;
                }
                else
                {
                    return m_device.IsAccessible ;
                }
            }
        }

        protected override void OnDeactivate(bool close)
        {
            // Dispose removes the state machine handler, and OnActivate adds it again, so repeated
            // activate/deactivate cycles do not stack subscriptions.
            Dispose();
            base.OnDeactivate(close);
        }

        protected override void OnActivate()
        {
            AddEvents();
            base.OnActivate();
        }

        void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            var btsEvent = (BtsEventID)(e.EventID);
            // Only DeviceUnreachable is handled; every other transition is ignored.
            if (btsEvent == BtsEventID.DeviceUnreachable)
            {
                RemoveEvents();
                // After this, RemoveEvents skips unsubscribing, so the later Dispose on
                // deactivation does not touch the device.
                m_device = null;
                var deviceUnreachable = GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine +
                                        GlobalResource.DialogWillBeClosed;
                // The transition event may arrive off the UI thread, so the error is marshalled
                // through the dispatcher.
                Dispatch.OnUiThread(() => ErrorApplying(deviceUnreachable));
            }
        }

#region Private Methods

        private void AddEvents()
        {
            if (m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
            }
        }

        private void RemoveEvents()
        {
            if (m_device != null && m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted -= StateMachineTransitionCompletedHandler;
            }

        }

        protected override void InitializeFields(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            if (receivedValues.ContainsKey(BLConsts.eConfigPages.GlobalData) &&
                receivedValues[BLConsts.eConfigPages.GlobalData] is IGlobalData &&
                IsMitigationPageRequired(receivedValues))
            {
                // Looking up the page by its title keeps the Advanced page from being added twice
                // when values are received again.
                var isAdvancedPageExist = m_activationScreens.Any(a => a.Name.Equals(GlobalResource.AdvancedPageTitle));

                if (!isAdvancedPageExist)
                {
                    m_activationScreens.Add(new AdvancedViewModel(m_device));
                }
            }

            // The WiFi page is skipped when the power mode is Security, and ULC products get their
            // own WiFi view model.
            if (m_device.Support.WifiSupported && m_device.Ethernet.WiFiPowerMode != WiFiPowerModes.Security)
            {
                var isWifipageExist = m_activationScreens.Any(a => a.Name.Equals(GlobalResource.WifiPageTitle));
                if (!isWifipageExist)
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

            base.InitializeFields(receivedValues);
        }

        private bool CheckLinkState(ICpePtp cpe)
        {
            // Any state other than these three counts as a usable link.
            return cpe.LinkState != BLConsts.eCpeStates.Disassociated &&
                   cpe.LinkState != BLConsts.eCpeStates.Aborted && cpe.LinkState!= BLConsts.eCpeStates.Relinking;
        }

        protected override bool IsMitigationPageRequired(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            // The base rule is checked first; if it rejects, the band is not examined.
            if (!base.IsMitigationPageRequired(receivedValues))
            {
                return false;
            }

            var retVal = m_device as IBtsPtp;
            // Band checks apply only to IBtsPtp devices with a positive band id.
            if (retVal != null&&((IHaveAntenna)m_device).Antenna.FrequencyBandId>0)
            {
                // Takes the two characters at index 2 of the decimal band id; for example, 12013
                // gives "01", which, on a ULC-capable device, means the page is not required.
                if (((IHaveAntenna)m_device).Antenna.FrequencyBandId.ToString().Substring(2,2).Equals("01")&& retVal.Support.ULCSupported)
                {
                    return false;
                }
            }
            return true;
        }
#endregion

        #region IDispose
        public override void Dispose()
        {
            // Unsubscribes before base disposal while the device reference may still be set.
            RemoveEvents();
            base.Dispose();
        }
        #endregion
    }
}
