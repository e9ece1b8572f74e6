/*
 * Configuration dialog for a sync device. The constructor builds the page view models, adds a GPS
 * page and an antenna page by product type, flags the pages as configuration pages, and takes a
 * multi-alert manager keyed by the product name. Activation subscribes to the device state
 * machine. When UnreachableDevice arrives, the handler unsubscribes, drops the device and closes
 * the dialog on the UI thread with a message. InitializeFields adds Advanced and WiFi pages on
 * demand before passing the received values to the base class. EthHssViewModel extends the HSS
 * page with an Ethernet HSS sub-model and keeps its state, validation, dirtiness, warnings and
 * snapshot in step with the page.
 */
using PelveTro.Config.ViewModel;
using System;
using System.Linq;
using System.Windows.Threading;

using Caliburn.Micro;

using WmuxCommonCS;
using WmuxDALIntefaces;

using Dispatch = System.Windows.Threading.Dispatch;
using System.Windows.Controls;
using System.Windows;
using System.Collections.Generic;
using System.Windows.Input;
using LogoFX.Async;
using LogoFX.Data;

namespace PelveTro.Dialogs.ViewModels
{
    internal class SyncConfigurationViewModel : ConfigurationViewModel
    {
        #region Data Members

        private const string WINDOW_NAME = "ISU Configuration";
        
        private SystemConfigViewModel m_systemPageVM;
        private ManagementViewModel m_managementVM;
        private InventoryViewModel m_inventoryVM;
        private SecurityViewModel m_securityVM;
        private DateAndTimeViewModel m_dateAndTime;
        private OperationsViewModel m_operations;
        private EthernetSyncViewModel m_ethernet;
        private HssViewModel m_hssVM;
        /// <summary>
        /// One helper instance is shared by the management, security and WiFi pages, so they work
        /// on the same data.
        /// </summary>
        private PageDataHelper m_pageDataHelper;

        #endregion

        #region Ctor

        public SyncConfigurationViewModel(ISyncDevice device)
            : base(device)
        {   
            m_pageDataHelper = new BtsPageDataHelper(device);

            m_systemPageVM = new SystemConfigViewModel(device);
            m_managementVM = new ManagementViewModel(device, null) { SharedDataHelper = m_pageDataHelper };
            m_inventoryVM = new InventoryViewModel(device);
            m_securityVM = new SecurityViewModel(device) { SharedDataHelper = m_pageDataHelper };
            m_dateAndTime = new DateAndTimeViewModel(device);
            m_ethernet = new EthernetSyncViewModel((device));
            m_hssVM = new SyncUnitHssViewModel(device);
            // CustomAction mirrors the operations page's busy state into the dialog's IsBusy, and
            // SendCloseOrder closes the dialog through m_closureEvent(true).
            m_operations = new OperationsViewModel(device) { CustomAction = (newState) => IsBusy = newState, SendCloseOrder = () =>m_closureEvent(true) };
            // Pages are kept in insertion order: the GPS page is appended after the operations
            // page, and Insert(1, ...) places the OSU antenna page right after the system page.
            m_activationScreens = new System.Collections.ObjectModel.ObservableCollection<PageViewModel>
            {
                m_systemPageVM,
                m_managementVM,
                m_inventoryVM,
                m_hssVM,
                m_securityVM,
                m_dateAndTime,
                m_ethernet,
                m_operations                
            };

			// For example, an OSU product gives "OSU", a geoposition device that is not OSU gives
			// "GSU", and any other device keeps "ISU"; the GPS page is added in the first two
			// cases.
			string name = "ISU";
            if( (m_device is IGeoposiotionSyncDevice) || m_runtimeSettings.IsOsuProduct )
            {
                m_activationScreens.Add(new GpsSyncViewModel(m_device));
				name = m_runtimeSettings.IsOsuProduct ? "OSU" : "GSU";
            }

            if(m_runtimeSettings.IsOsuProduct)
            {
                m_activationScreens.Insert(1, new TxAntennaOsuViewModel(m_device));
            }

            // Marks the pages present at this point; pages added later in InitializeFields are not
            // passed through this loop.
            m_activationScreens.ForEach(a => a.IsConfig = true);
			
			_sMultiAlertManager = IoC.Get<IDataAccess>().DataLayer.GetMultiAlertManager(name); 
        }

        #endregion

        #region Windows Events

        /// <summary>
        /// Dispose removes the state machine subscription before the base class deactivates.
        /// </summary>
        protected override void OnDeactivate(bool close)
        {
            Dispose();
            base.OnDeactivate(close);
        }

        /// <summary>
        /// Subscription happens on each activation and is removed on deactivation through Dispose;
        /// the title falls back to an empty device name when Name is null.
        /// </summary>
        protected override void OnActivate()
        {
            AddEvents();
            DisplayName = "ISU Configuration " + (m_device.Name ?? string.Empty);
            base.OnActivate();
        }

        #endregion

        #region Events

        /// <summary>
        /// Only UnreachableDevice is handled: the handler unsubscribes first, then nulls m_device
        /// so the later RemoveEvents in Dispose skips the device, and marshals the closure to the
        /// UI thread through Dispatch.OnUiThread.
        /// </summary>
        private void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            var eventId = (SyncEventID)(e.EventID);
            if (eventId == SyncEventID.UnreachableDevice)
            {
                RemoveEvents();
                var deviceUnreachable = GlobalResource.genMsg_WmuxDeviceUnreachable +
                                        Environment.NewLine + GlobalResource.DialogWillBeClosed;
                m_device = null;
                Dispatch.OnUiThread(() => m_closureEvent(true, deviceUnreachable));
            }
        }

        #endregion

        #region Task Management

        private void AddEvents()
        {
            // m_device itself is not null-checked, so this needs a device, unlike RemoveEvents.
            if (m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
            }
        }

        private void RemoveEvents()
        {
            // m_device can be null here after the unreachable handler has run.
            if (m_device != null && m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted -= StateMachineTransitionCompletedHandler;
            }
        }
        #endregion

        /// <summary>
        /// Pages are added before base.InitializeFields runs, and the title checks stop repeated
        /// calls from adding duplicates; IsMitigationPageRequired is evaluated only once GlobalData
        /// exists and is an IGlobalData.
        /// </summary>
        protected override void InitializeFields(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            if (receivedValues.ContainsKey(BLConsts.eConfigPages.GlobalData) &&
                receivedValues[BLConsts.eConfigPages.GlobalData] is WmuxDALIntefaces.IGlobalData &&
                IsMitigationPageRequired(receivedValues))
            {
                if (!(m_activationScreens.Any(a => a.Name.Equals(WmuxCommonCS.GlobalResource.AdvancedPageTitle))))
                {
                    m_activationScreens.Add(new AdvancedViewModel(m_device));
                }
            }

            // A WiFi page is added only when WiFi is supported and the power mode is not
            // OffForced; ULC products get the ULC variant, and both share m_pageDataHelper.
            if (m_device.Support.WifiSupported && m_device.Ethernet.WiFiPowerMode != WiFiPowerModes.OffForced)
            {
                if (!m_activationScreens.Any(a => a.Name.Equals(WmuxCommonCS.GlobalResource.WifiPageTitle)))
                {
                    if (m_device.IsUlcProduct)
                    {
                        m_activationScreens.Add(new WifiConfigUlcViewModel(m_device) {SharedDataHelper = m_pageDataHelper});
                    }
                    else
                    {
                        m_activationScreens.Add(new WifiConfigViewModel(m_device) {SharedDataHelper = m_pageDataHelper});
                    }
                }
            }
            base.InitializeFields(receivedValues);
        }

        public override void Dispose()
        {
            RemoveEvents();
            base.Dispose();
        }
    }

    /// <summary>
    /// HSS page with an Ethernet HSS sub-model; each override below calls the base behaviour and
    /// then forwards to the sub-model, mostly only when IsHssEnabled.
    /// </summary>
    [UseView("HssView")]
    internal class EthHssViewModel : HssViewModel
    {
        #region Data Members

        private EHssConfigViewModel _ethernetHssParameters;
        #endregion

        #region Ethernet Elements

        /// <summary>
        /// Gets or sets the ethernet hss parameters in the E-Hss tab
        /// </summary>
        /// <value>
        /// EthernetHssParameters.
        /// </value>
        public EHssConfigViewModel EthernetHssParameters
        {
            get
            {
                return _ethernetHssParameters;
            }
            set
            {
                _ethernetHssParameters = value;
                NotifyOfPropertyChange(() => EthernetHssParameters);
            }
        }
        #endregion

        #region Desired State

        /// <summary>
        /// Gets or sets the state of the desired.
        /// </summary>
        /// <value>
        /// The state of the desired.
        /// </value>
        public override GlobalConsts.eHSSOperatingStates DesiredState
        {
            get
            {
                return m_desiredState;
            }
            set
            {
                m_desiredState = value;

                // The null check covers the time before the constructor creates the sub-model;
                // afterwards each state change re-initializes the sub-model's protocols before
                // notifying.
                if(EthernetHssParameters != null)
                {
                    EthernetHssParameters.InitProtocols(m_desiredState);
                }
                NotifyOfPropertyChange(() => DesiredState);
            }
        }
        #endregion

        #region Validation Events

        /// <summary>
        /// Is written on the page correctly
        /// </summary>
        internal override bool IsErrorOnPage
        {
            get
            {
                // Does not consult base errors; it reports only the sub-model's errors, and only
                // while HSS is enabled.
                return EthernetHssParameters != null && IsHssEnabled && EthernetHssParameters.IsErrorOnPage;
            }
        }

        /// <summary>
        /// Used to begin Validation after Page initialization finished
        /// </summary>
        internal override bool ValidationEnabled
        {
            get
            {
                return m_beginValidation;
            }
            set
            {
                // While HSS is disabled the flag is stored here but not forwarded, so the
                // sub-model keeps its earlier setting.
                m_beginValidation = value;

                if(EthernetHssParameters != null && IsHssEnabled)
                {
                    EthernetHssParameters.ValidationEnabled = value;
                }
            }
        }
        #endregion

        #region Ctor

        public EthHssViewModel(IDevice device, BtsPageDataHelper sharedDataHelper)
            : base(device)
        {
            SharedDataHelper = sharedDataHelper;
            m_states = new List<string>
            {
                GlobalResource.hssTxtHSM,
                GlobalResource.hssTxtHscCt,
                GlobalResource.hssTxtHscDt
            };

            // The cast is only reached after the is-check; devices with limited E-HSS support lose
            // the HSM choice, leaving two states.
            if(m_device is IBts && ((IBts)m_device).Support.LimitedEhssSupported)
            {
                m_states.Remove(GlobalResource.hssTxtHSM);
            }

            // The callbacks send the sub-model's writes, inserts and discovery requests through
            // this page's device; the cast holds because the constructor parameter is a
            // BtsPageDataHelper.
            EthernetHssParameters = new EHssConfigViewModel(SetCallback, DiscoveryCallback, InsertCallback)
            {
                ShareDataHelper = (BtsPageDataHelper)(SharedDataHelper)
            };
       }
        #endregion

        #region Commands
        public ICommand ClearSyncSecondsCommand
        {
            get
            {
                // Writes 0 to the acquisition seconds attribute, then requests the acquisition
                // data so the shown value is refreshed; each get builds a new command.
                return LogoFX.Infra.ActionCommand.Do(() =>
                                                          {
                                                              m_device.SetAttributeData(MibAttributes.HssAcquisitionSeconds, 0);
                                                              m_device.SetDataRequest(BLConsts.eMPBLInterrupts.GetHssAcquisitionData);
                                                          });
            }
        }

        public ICommand DetailsCommand
        {
            get
            {
                return LogoFX.Infra.ActionCommand.Do(DetailsCommandInvoke);
            }
        }
        #endregion

        #region Initial Value Update
        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            EthernetHssParameters.UpdateInitialValues();
        }

        #endregion

        #region Create Warning Message
        internal override void CreateWarningMessage()
        {
            base.CreateWarningMessage();
            // For example, a change from offLine to another state on a device with 2 links sets
            // the flag; the cast requires the device to be an IBts.
            bool needToShowWarning = (m_desiredState != m_initialDesiredState &&
                m_initialDesiredState == GlobalConsts.eHSSOperatingStates.offLine &&
                ((IBts)m_device).NumberOfLinks > 0); 
            bool isIgnoreEhssConflict;
            // Runs every time, even when the flag is already set; the ignore-conflict result alone
            // also triggers the alert when links exist.
            EthernetHssParameters.CreateWarningMessage(out isIgnoreEhssConflict);
            if (isIgnoreEhssConflict  && ((IBts)m_device).NumberOfLinks > 0)
                needToShowWarning = true;

            if (needToShowWarning)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.hssOperatingStateIsActivated,
                               GlobalConsts.eNodeNames.SIG, GlobalConsts.eSeverities.Single, "");
            }
        }
        #endregion

        #region Page Events

        public override void OnActivate()
        {
            base.OnActivate();
            if (EthernetHssParameters != null && IsHssEnabled)
            {
                EthernetHssParameters.OnActivate();
            }
        }
        #endregion

        protected override void InitPageFields()
        {
            base.InitPageFields();
            // The sub-model is filled from the same snapshot as the page, then writes its values
            // into the shared data helper.
            EthernetHssParameters.Init(m_initialValues);
            EthernetHssParameters.UpdateDataHelperValues();

        }

        #region Callbacks

        private void DiscoveryCallback(DiscoveryOptions discoveryOptions)
        {
            HssDiscoveryDataViewModel hssDiscoveryVM = new HssDiscoveryDataViewModel(m_device, discoveryOptions);
            IoC.Get<IWindowManager>().ShowDialog(hssDiscoveryVM);

        }

        private void SetCallback(string attrName, object value)
        {
            m_device.SetAttributeData(attrName, value);
        }

        private void InsertCallback(string attrName, object value, int insertIndex = 0)
        {
            // The third argument is always 0; only insertIndex varies.
            m_device.InsertAttributeData(attrName, value, 0, insertIndex);
        }

        private void DetailsCommandInvoke()
        {
            var hsmDetailsVM = new HsmDetailsMonitorViewModel(m_device);
            IoC.Get<IWindowManager>().ShowDialog(hsmDetailsVM);
        }
        #endregion Call Backs   
        #region Get Data
        /// <summary>
        /// When the sub-model is null the result is false even if the base found changes. For
        /// example, a clean base with a dirty sub-model gives true while HSS is enabled and false
        /// while it is disabled; queuing passes the base's dirtiness to SetData.
        /// </summary>
        protected override bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            m_isPageDirty = base.FindDirtyAttributes(isAddToQueueRequired);

            if (EthernetHssParameters == null)
            {
                return false;
            }
            if (isAddToQueueRequired && IsHssEnabled)
            {
                EthernetHssParameters.SetData(m_desiredState, m_isPageDirty);
            }
            if (IsHssEnabled)
            {
                m_isPageDirty = m_isPageDirty || EthernetHssParameters.IsDirty;
            }
            return m_isPageDirty;
        }
        #endregion Get Data

        
    }
}
