/*
 * Runs a dialog that loads the automatic antenna realignment configuration from the active base
 * station and writes it back only when it has changed. The base station comes from the PTP data
 * layer when that is accessible, otherwise from the sector, and the constructor and OnViewLoaded
 * pick it in the same order. OnViewLoaded sends an asynchronous get, and its callback fills
 * InitData and clears IsBusy. ApplyAndClose compares InitData with the received copy and, if they
 * differ, sends a set request whose callback closes the dialog on success. A disconnection event
 * subscribed on load also closes the dialog, and every close goes through CloseDialogWindow, which
 * unsubscribes it.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System;
    using System.Windows;
    using System.Windows.Input;
    using Caliburn.Micro;
    using LogoFX.Async;
    using LogoFX.Infra;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Services;
    using BraveRo.Dialogs.ViewModels;

    /// <summary>
    /// Screen view model for the dialog, built with the CPE index that its get and set requests
    /// carry.
    /// </summary>
    internal class AutomatiAntennaAlignmentConfigViewModel : Screen
    {
        #region Constants
        private const string AUTOMATIC_REALIGNMENT_TITLE = "Automatic Antenna Alignment";
        private const string CONNECTION_TO_HBS_IS_REQUIRED = "Set cannot be performed. Connection to HBS is required";

        #endregion

        #region Private Fields

        /// <summary>
        /// CPE index passed with get and set requests; it is forced to 1 when the PTP data layer is
        /// used.
        /// </summary>
        private int _cpeId = 0;
        private bool _isBusy;
        private readonly IAppAdministrationService _service;
        /// <summary>
        /// Configuration as received from the base station; ApplyAndClose compares InitData against
        /// it to decide whether a set is needed.
        /// </summary>
        private IAutomaticRealignmentConfig _initData;
        private bool _isErrorOnPage;
        private IBts _bts;

        #endregion // Private Fields

        #region Public Properties

        public bool IsBusy
        {
            get
            {
                return _isBusy;
            }

            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        public bool IsErrorOnPage
        {
            get
            {
                return _isErrorOnPage;
            }
            set
            {
                _isErrorOnPage = value;
                NotifyOfPropertyChange(() => IsErrorOnPage);
            }
        }

        /// <summary>
        /// Configuration object taken from the selected base station; the get callback updates it
        /// from the reply, and the set request sends its string form.
        /// </summary>
        public IAutomaticRealignmentConfig InitData { get; private set; }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(CloseDialogWindow); }
        }

        public ICommand ApplyAndCloseCommand
        {
            // Enabled only while IsApplyAllowed returns true; each read builds a new command
            // object.
            get { return ActionCommand.When(IsApplyAllowed).Do(ApplyAndClose); }
        }
        #endregion // Public Properties

        #region Constructor

        public AutomatiAntennaAlignmentConfigViewModel(int cpeId)
        {
            _cpeId = cpeId;
            _service = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();
            if (IoC.Get<IDataAccess>().Sector != null)
            {
                InitData = IoC.Get<IDataAccess>().Sector.Bts.AutomaticRealignmentConfig;
            }
            // Checked after the sector, so an accessible PTP base station overrides both the
            // sector's configuration and the CPE index.
            if (IoC.Get<IDataAccess>().PtpDataLayer != null && IoC.Get<IDataAccess>().PtpDataLayer.Bts.IsAccessible)
            {
                InitData = IoC.Get<IDataAccess>().PtpDataLayer.Bts.AutomaticRealignmentConfig;
                _cpeId = 1; // for CPE 1
            }
        }

        #endregion
        #region Protected Methods
        protected override void OnViewLoaded(object view)
        {
            DisplayName = AUTOMATIC_REALIGNMENT_TITLE;
            _bts = null;
            if (IoC.Get<IDataAccess>().Sector != null)
            {
                _bts = IoC.Get<IDataAccess>().Sector.Bts;
            }
            if (IoC.Get<IDataAccess>().PtpDataLayer != null && IoC.Get<IDataAccess>().PtpDataLayer.Bts.IsAccessible)
            {
                _bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            }
            // With neither source available, the dialog shows a communication error and closes
            // without requesting data or subscribing to disconnection.
            if (_bts == null)
            {
                IsBusy = true;
                MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, AUTOMATIC_REALIGNMENT_TITLE,
                                MessageBoxButton.OK, MessageBoxImage.None, false, null);
                CloseDialogWindow();
                return;
            }

            // The reply arrives in AutomaticRealignmentCallback, and IsBusy stays true until that
            // callback succeeds.
            _bts.GetDataRequest(BLConsts.eMPBLInterrupts.EVT_SYS_MON_GET_AUTOREALIGNMENT, AutomaticRealignmentCallback, _cpeId);
            AddEvents();
            IsBusy = true;
        }

        private void AutomaticRealignmentCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            var isDataReceived = true;
            if (ev == null || ev.Responce == null)
            {
                GlobalMethods.Log("ERROR::AutomaticRealignmentConfig: Init Data data is null");
                isDataReceived = false;
            }
            if (isDataReceived)
            {
                GlobalMethods.Log("AutomaticRealignmentConfig data received: " + ev.Responce.DataObject);

                // A reply whose data object is not a realignment configuration is handled the same
                // as no reply.
                _initData = ev.Responce.DataObject as IAutomaticRealignmentConfig;
                isDataReceived = _initData != null;
            }
                      
            if (!isDataReceived)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, AUTOMATIC_REALIGNMENT_TITLE,
                    MessageBoxButton.OK, MessageBoxImage.None, false);
                CloseDialogWindow();
                return;
            }
            // InitData is updated from the received object instead of being replaced, and
            // _initData stays as the received snapshot for the comparison in ApplyAndClose.
            InitData.UpdateData(_initData);

            IsBusy = false;
        }

        public void ApplyAndClose()
        {
            // When InitData equals the received snapshot there is nothing to send, so the dialog
            // just closes.
            if (!InitData.Equals(_initData))
            {
                // If the base station is no longer accessible, the change is dropped and the
                // dialog closes with a message.
                if (!_bts.IsAccessible)
                {
                    MessageBoxViewModel.Show(CONNECTION_TO_HBS_IS_REQUIRED, AUTOMATIC_REALIGNMENT_TITLE,
                        MessageBoxButton.OK, MessageBoxImage.None, false);
                    CloseDialogWindow();
                    return;
                }
                IsBusy = true;
                // The attribute value is staged first with the CPE index, then the set request
                // sends it, and SetDataCallBack handles the reply.
                _bts.SetAttributeData(MibAttributes.AutoRealignmentConfiguration, InitData.ToString(), _cpeId);
                _bts.SetDataRequest(BLConsts.eMPBLInterrupts.EVT_SYS_MON_SET_AUTOREALIGNMENT, SetDataCallBack);
            }
            else
                CloseDialogWindow();

        }

        private void SetDataCallBack(AsyncResponceEventArgs<IUIResponse> ev)
        {
            // Busy is cleared on both outcomes; on failure the dialog stays open so the user can
            // apply again or cancel.
            IsBusy = false;

            if (ev == null || ev.Responce == null)
            {
                GlobalMethods.Log("ERROR::SetDataCallBack: Failed to Perform Set Attribute");
                MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg, AUTOMATIC_REALIGNMENT_TITLE,
                    MessageBoxButton.OK, MessageBoxImage.None, false);
                return;
            }

            CloseDialogWindow();

        }

        private void AddEvents()
        {
            _service.OnDisconnectionDetected += ServiceOnDisconnectionDetected;
        }

        private void RemoveEvents()
        {
            _service.OnDisconnectionDetected -= ServiceOnDisconnectionDetected;
        }

        private void ServiceOnDisconnectionDetected()
        {
            // Detaches before showing the message; CloseDialogWindow then removes the handler
            // again, which has no effect on an event that is already detached.
            RemoveEvents();

            MessageBoxViewModel.Show(GlobalResource.genMsgLinkDisconnectionDetected, AUTOMATIC_REALIGNMENT_TITLE,
                MessageBoxButton.OK, MessageBoxImage.None, false);
            CloseDialogWindow();
        }

        private void CloseDialogWindow()
        {
            RemoveEvents();
            TryClose();
        }

        /// <summary>
        /// Apply is allowed in any mode other than Immediate, and Immediate needs at least one of
        /// the three ImmediateLimit flags enabled. For example, Immediate with all three flags off
        /// returns false, while any other mode returns true whatever the flags are.
        /// </summary>
        private bool IsApplyAllowed()
        {
            if (InitData == null)
                return false;

            return InitData.ReAlignmentMode != ReAlignmentModes.Immediate ||
                   (InitData.ImmediateLimitAggEnabled ||
                    InitData.ImmediateLimitDlEnabled ||
                    InitData.ImmediateLimitUlEnabled);
        }
        #endregion
    }
}
