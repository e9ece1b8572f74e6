/*
 * Builds the link configuration dialog for a point-to-point base station. The constructor creates
 * one page data helper and hands it to the page service and to each page, so the channel, Ethernet
 * and optional sync pages share data. SendDataRequest asks the device for the PtP configuration
 * and, on a well-formed answer, fills the pages and marks the data as received. Activation
 * subscribes to the device state machine, and deactivation disposes, which unsubscribes. An EXIT
 * transition unsubscribes early, drops the device reference and reports the device as unreachable,
 * while other transitions go to the channel page.
 */
namespace PelveTro.Dialogs.ViewModels.PointToPoint
{
    using System.Collections.ObjectModel;
    using Caliburn.Micro;
    using LogoFX.Async;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using BraveRo.Dialogs.ViewModels;
    using System;
    using System.Timers;
    using System.Windows;
    using System.Windows.Threading;

    internal class PtpServiceConfigurationViewModel : ConfigurationViewModel
    {
        /// <summary>
        /// Used both as the dialog title and as the caption of its error messages.
        /// </summary>
        private const string LINK_CONFIGUARTION = "Link Configuration";

        private EthernetLinkPtPViewModel m_ethernet;

        /// <summary>
        /// Holds either the high-resolution or the standard channel page, chosen in the
        /// constructor; state machine transitions other than EXIT are passed to it.
        /// </summary>
        private PageViewModel m_channelVM;

        private SyncServiceViewModel _syncService;

        public PtpServiceConfigurationViewModel(IBts device) : base(device)
        {
            var helper = new BtsPageDataHelper(device);
            _configurationPagesService.PageDataHelper = helper;

            m_ethernet = new EthernetLinkPtPViewModel(device) { SharedDataHelper = helper };

            // Both channel page variants get the same settings, and only the type depends on
            // IsHighResolution. CustomAction mirrors the page's busy state onto the dialog, and
            // SendCloseOrder closes the dialog without navigating to apply.
            if (device.Product.IsHighResolution)
            {
                m_channelVM = new ChannelHrViewModel(device)
                {
                    VisibilitySectorIdView = true,
                    IsDelaySensitivityFeatureVisible = true,
                    CustomAction = delegate(bool newState)
                    {
                        IsBusy = newState;
                    },
                    SendCloseOrder = delegate(){TryCloseView(navigateApply : false);},
                    SharedDataHelper = helper
                };
            }
            else
            {
                m_channelVM = new ChannelViewModel(device)
                {
                    VisibilitySectorIdView = true,
                    IsDelaySensitivityFeatureVisible = true,
                    CustomAction = delegate(bool newState)
                        {
                            IsBusy = newState;
                        },
                    SendCloseOrder = delegate(){TryCloseView(navigateApply : false);},
                    SharedDataHelper = helper
                };
            }

            // The sync page is always created, but it is added to the pages only when the device
            // supports the sync service.
            _syncService = new SyncServiceViewModel(device) {SharedDataHelper = helper};

            // The channel and Ethernet pages are always shown, in that order, and the sync page is
            // appended after them.
            m_activationScreens = new ObservableCollection<PageViewModel>
                {
                    m_channelVM, 
                    m_ethernet
                };

            if (device.SyncService.IsSupported)
            {
                m_activationScreens.Add(_syncService);
            }

            // Every page is flagged as a configuration page before activation.
            m_activationScreens.ForEach(a => a.IsConfig = true);

            _sMultiAlertManager = 
                IoC.Get<IDataAccess>().DataLayer.GetMultiAlertManager(GlobalResource.PtPHbsName);
        }

        /// <summary>
        /// Issues the PtP configuration request and raises IsBusy; the callback clears it on every
        /// path. A null or failed response shows a generic error. An answer whose data is not a
        /// page-to-model dictionary shows a load failure only when the error status is
        /// NoConnectToBS, and otherwise returns silently. Only a valid dictionary fills the fields,
        /// runs the sector band-mismatch check and sets IsDataReceaved.
        /// </summary>
        protected override void SendDataRequest()
        {
            m_device.GetDataRequest(BLConsts.eMPBLInterrupts.PtP_Cnf, 
                (a) =>
                    {
                        IsBusy = false;
                        if (a == null || 
                            a.Error != null)
                        {
                           MessageBoxViewModel.Show(GlobalResource.ERROR_3021_ErrorOccured, 
                                                                 LINK_CONFIGUARTION);
                            return;
                        }
                        var answer = a.Responce.DataObject as 
                            System.Collections.Generic.Dictionary<BLConsts.eConfigPages, System.Collections.Generic.List<LogoFX.Data.IModel>>;
                                 

                        if (answer == null)
                        {
                            if (a.Responce.ErrorStatus == BLConsts.DataReceiveError.NoConnectToBS)
                            {
                                MessageBoxViewModel.Show(
                                    GlobalResource.frmCnfgMilRTMsg_LoadFailed,
                                    LINK_CONFIGUARTION);
                            }
                            return;
                        }

                        InitializeFields(answer);

                        IoC.Get<IDataAccess>().PtpDataLayer.CheckSectorForBandMismatch();
                        IsDataReceaved = true;
                    }
                );
            IsBusy = true;
        }

        /// <summary>
        /// Dispose detaches the state machine handler before the base deactivation runs.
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

            DisplayName = LINK_CONFIGUARTION;
        }

        /// <summary>
        /// On EXIT the handler detaches itself and clears m_device, so a later RemoveEvents from
        /// Dispose finds no device and does nothing. The unreachable message is built here and
        /// shown through the UI dispatcher.
        /// </summary>
        private void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            var eventId = (BtsEventID) e.EventID;
            if (eventId == BtsEventID.EXIT)
            {
                RemoveEvents();
                m_device = null;
                var deviceUnreachable = GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine +
                                            GlobalResource.DialogWillBeClosed;
                Dispatch.OnUiThread(
                    () => MessageBoxViewModel.Show(deviceUnreachable, DisplayName)
                    );
                return;
            }

            m_channelVM.StateChanged(sender, e);
        }

        /// <summary>
        /// Subscribes only when the device has a state machine. RemoveEvents checks both the device
        /// and its state machine because m_device is set to null after EXIT.
        /// </summary>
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

        public override void Dispose()
        {
            RemoveEvents();
            base.Dispose();
        }
    }
}
