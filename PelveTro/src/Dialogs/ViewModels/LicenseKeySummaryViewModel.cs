/*
 * Shows the outcome of applying license keys to a set of devices and lets the user trigger the
 * follow-up actions it calls for. The constructor turns each activation result into a titled
 * summary row. From the key types and activation flags it decides whether an HBS reset, a
 * resynchronisation or an FTA activation is needed. Apply first runs an asynchronous FTA
 * activation, whose callback re-enters Apply to continue with the reset or resync before the
 * dialog closes. While active, the dialog listens for link disconnection and closes itself when
 * one is reported.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxBusinessLogic;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    public class LicenseKeySummaryViewModel : Screen
    {
        #region Constants

        private const string RESYNCHRONIZATION_HINT = "If Resynchronization is not performed, successful update will take effect after the reset.";
        private const string HBS_RESET_WARNING_MESSAGE = "This action will cause HBS reset";
        #endregion

        #region Members

        public class SummaryData
        {
            public string Title { get; set; }
            public IActivationData Data { get; set; }
        }

        /// <summary>
        /// Matches results for an FTA backup key that was activated. It decides whether FTA
        /// activation is offered and picks the serials sent for it.
        /// </summary>
        private readonly Predicate<IActivationData> _ftaDevices;
        private readonly IEnumerable<IActivationData> _activationResult;
        private readonly IDevice _device;
        private readonly IAppAdministrationService _appService;

        private bool _isBusy;
        #endregion

        #region Properties

        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;
                this.NotifyOfPropertyChange(() => IsBusy);
            }
        }
        /// <summary>
        /// This list is for View presentation
        /// </summary>
        public List<SummaryData> DeviceActivationStatuses { get; set; }
        /// <summary>
        /// Amount of keys applied on Heads
        /// </summary>
        public int KeysApplied
        {
            get
            {
                // Rows whose device name is empty are not counted as applied keys.
                return DeviceActivationStatuses.Count(das => (das.Data.Name != string.Empty));
            }
        }
        /// <summary>
        /// Amount of keys applied successfulLy on heads
        /// </summary>
        public int SuccessfulllyApplied
        {
            get
            {
                return DeviceActivationStatuses.Count(das => (das.Data.IsActivated));
            }
        }
        /// <summary>
        /// Releates to activation of resync keys
        /// </summary>
        public bool IsResyncRequired { get; private set; }
        /// <summary>
        /// Relates to KEY_TYPE_FTA_BACKUP key type
        /// </summary>
        public bool IsFtaActivationRequired { get; private set; }
        /// <summary>
        /// Relates to any action to be done(resync, fta activation etc.)
        /// </summary>
        public bool IsAnyActionIsRequired { get; private set; }
        public bool IsHbsResetRequired { get; private set; }
        #endregion

        #region CheckBoxes Values

        private bool _isFtaChecked;
        public bool IsFtaChecked
        {
            get { return _isFtaChecked; }
            set
            {
                _isFtaChecked = value;
                this.NotifyOfPropertyChange(() => IsFtaChecked);
                this.NotifyOfPropertyChange(() => IsApplyEnabled);
            }
        }
        private bool _isResyncChecked;
        public bool IsResyncChecked
        {
            get { return _isResyncChecked; }
            set
            {
                _isResyncChecked = value;
                this.NotifyOfPropertyChange(() => IsResyncChecked);
                this.NotifyOfPropertyChange(() => IsApplyEnabled);
            }
        }
        private bool _isHbsResetChecked;
        public bool IsHbsResetChecked
        {
            get { return _isHbsResetChecked; }
            set
            {
                _isHbsResetChecked = value;
                this.NotifyOfPropertyChange(() => IsHbsResetChecked);
            }
        }
        /// <summary>
        /// Apply enabling is defined by FTA activation and Resync options only
        /// </summary>
        public bool IsApplyEnabled
        {
            // The HBS reset checkbox does not enable Apply; a required reset is confirmed inside
            // ApplySelectedActions instead.
            get { return IsFtaChecked || IsResyncChecked; }
        }
        public string DeviceHint
        {
            get { return RESYNCHRONIZATION_HINT; }
        }
        #endregion

        #region ICommands
        /// <summary>
        /// Cancel command
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(CloseDialog);
            }
        }
        public ICommand ApplyCommand
        {
            get
            {
                return ActionCommand.When(() => IsApplyEnabled).Do(ApplySelectedActions);
            }
        }
        #endregion

        #region ctor

        public LicenseKeySummaryViewModel(IEnumerable<IActivationData> activationResult, IDevice device)
        {
            _activationResult = activationResult;
            _device = device;
            _appService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();
            _ftaDevices = activation => activation.KeyType == LicenseTypes.KEY_TYPE_FTA_BACKUP && activation.IsActivated;
            InitActivatedStatuses();
            // Order matters: ReSyncConditionsExist returns false whenever IsHbsResetRequired is
            // already true, so the reset condition has to be computed first.
            IsHbsResetRequired = ResetHbsCondittionExists();
            IsResyncRequired = ReSyncConditionsExist();
            IsFtaActivationRequired = FtaActivationConditionsExist();
        }

        #endregion

        #region MemberFunctions

        protected override void OnActivate()
        {
            base.OnActivate();
            // CloseDialog and the disconnection handler both remove this subscription again, so it
            // lasts only while the dialog is open.
            _appService.OnDisconnectionDetected += AppServiceOnDisconnectionDetected;
            DisplayName = string.Format("{0} Summary", GlobalResource.LicenseActivation);
        }
        private void InitActivatedStatuses()
        {
            DeviceActivationStatuses = new List<SummaryData>();

            foreach (var device in _activationResult)
            {
                var activationResult = new SummaryData();
                // An empty name gets a placeholder title made of "No Device - " followed by the
                // serial.
                if (device.Name.Equals(string.Empty))
                {
                    activationResult.Title = "No Device" + " - " + device.Serial;
                }
                else
                {
                    activationResult.Title = string.Format("{0} - {1}", device.Name, device.Serial);
                }
                activationResult.Data = device;

                DeviceActivationStatuses.Add(activationResult);
            }
        }
        private void AppServiceOnDisconnectionDetected()
        {
            if (_appService != null)
            {
                // Unsubscribes first, so this handler runs at most once per subscription, then
                // informs the user and closes.
                _appService.OnDisconnectionDetected -= AppServiceOnDisconnectionDetected;
            }
            MessageBoxViewModel.Show(GlobalResource.genMsgLinkDisconnectionDetected);
            CloseDialog();
        }
        /// <summary>
        /// Validates if a Resync action required
        /// </summary>
        public bool ReSyncConditionsExist()
        {
            var result = false;
            if (IsHbsResetRequired)
            {
                return false;
            }
            foreach (var device in _activationResult)
            {
                // A result is the head when the connected device is a BTS with the same serial.
                // The head never triggers a resync, so the loop stops at the first other activated
                // result that reports a resync condition.
                var isHead = _device is IBts && device.Serial.Equals(_device.Product.SerialNumber);
                if (device.IsResyncCondition && device.IsActivated && !isHead)
                {
                    result = true;
                    break;
                }
            }
            return result;
        }
        /// <summary>
        /// Validates if a FTA action required
        /// </summary>
        public bool FtaActivationConditionsExist()
        {
            return _activationResult.Any(a => _ftaDevices(a));
        }

        private bool ResetHbsCondittionExists()
        {
            // A reset is needed only when a 32-subscriber key was activated on the connected
            // device itself, which must be a BTS carrying the result's serial number.
            Predicate<IActivationData> is32UsersActivation = a => a.KeyType == LicenseTypes.KEY_TYPE_32_SUBS &&
                                                                  a.IsActivated && _device is IBts &&
                                                                  a.Serial.Equals(_device.Product.SerialNumber);
            return _activationResult.Any(a => is32UsersActivation(a));

        }
        /// <summary>
        /// Resync perform by relevant Layer
        /// </summary>
        private void PerformReSync()
        {
            var dataLayer = IoC.Get<IDataAccess>().DataLayer;
            if (dataLayer != null)
            {
                // The data layer chooses which of the results to resynchronise; without a data
                // layer nothing happens.
                dataLayer.FilterDevicesToReSyncAndReSyncThem(_activationResult);
            }
        }
        /// <summary>
        /// FTA is performed on Sitesurveys only
        /// </summary>
        private void PerformFtaActivation(Action<string> callBack)
        {
            var sitesurveyDevicesData = _activationResult.Where(a => _ftaDevices(a));
            var activations = sitesurveyDevicesData.Select(a => a.Serial).ToList();
            // Only the serials of activated FTA backup keys are passed on, and the callback's text
            // is handled in ApplySelectedActions.
            IoC.Get<IDataAccess>().DataLayer.PerformSitesurveyActivation(activations, callBack);
        }

        private void PerformHbsReset()
        {
            IBts bts = null;
            var type = IoC.Get<IDataAccess>().DataLayer.GetType();
            // The BTS to reset comes from the sector or the point-to-point data layer. Any other
            // data layer is logged, and the method returns without resetting.
            switch (IoC.Get<IDataAccess>().DataLayer)
            {
                case ISector _:
                    {
                        bts = IoC.Get<IDataAccess>().Sector.Bts;
                        break;
                    }
                case IPtpDataLayer _:
                    {
                        bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
                        break;
                    }
                default:
                    {
                        ErrorLogger.AddToLog("ERROR::LicenseKeySummaryViewModel:PerformHbsReset - Invalid DataLayer for reset HBS ({0})", type.Name);
                        return;
                    }
            }
            var sector = IoC.Get<IDataAccess>().DataLayer as ISector;
            if (sector != null)
            {
                bts = sector.Bts;
            }

            var device = IoC.Get<IDataAccess>().DataLayer;
            object data = "3";
            // The reset value is set on the BTS first and then sent with the reset-device
            // interrupt.
            bts.SetAttributeData(MibAttributes.Reset, data, 0);
            bts.SetDataRequest(eMPBLInterrupts.INT_RESET_DEVICE);

            // A failure to record the reset notice in the trap list is only logged; it does not
            // stop the reset already requested.
            try
            {
                IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(bts.Name + " " + GlobalResource.frmMDIMsg_SiteWillbeReset, GlobalConsts.eTrapType.RESET);
            }
            catch (Exception ex)
            {
                GlobalMethods.Log(ex.Message, false);
            }
        }
        /// <summary>
        /// Activation and Resync will be performed(if relevant keys available)
        /// </summary>
        private void ApplySelectedActions()
        {
            // Cancelling the confirmation stops every action, including FTA. Because the FTA
            // callback re-enters this method, the confirmation is asked again on that second pass.
            if (IsHbsResetRequired && (MessageBoxResult.OK != MessageBoxViewModel.Show(HBS_RESET_WARNING_MESSAGE,
                                                                                       DisplayName,
                                                                                       MessageBoxButton.OKCancel,
                                                                                       MessageBoxImage.Exclamation)))
            {
                return;
            }
            if (IsFtaChecked)
            {
                // Clearing the FTA choice before the asynchronous call lets the re-entry from the
                // callback skip this branch and go on with the remaining actions. IsBusy covers
                // the wait.
                IsFtaChecked = false;
                IsBusy = true;
                PerformFtaActivation(
                        threadSafetyResp =>
                        {
                            IsBusy = false;

                            // A non-empty string from the activation is shown as an error, but the
                            // remaining actions still run.
                            if (!string.IsNullOrEmpty(threadSafetyResp))
                            {
                                MessageBoxViewModel.Show(threadSafetyResp.ToString(), DisplayName, MessageBoxButton.OK, MessageBoxImage.Error);
                            }
                            ApplySelectedActions();
                        });
                return;
            }
            if (IsHbsResetRequired)
            {
                PerformHbsReset();
            }
            // Resync is skipped when an HBS reset is performed, even if it was checked.
            if (IsResyncChecked && !IsHbsResetRequired)
            {
                PerformReSync();
            }
            CloseDialog();
        }

        /// <summary>
        /// Closes the Dialog window
        /// </summary>
        private void CloseDialog()
        {
            // Every exit goes through here, so the disconnection subscription does not outlive the
            // dialog.
            if (_appService != null)
            {
                _appService.OnDisconnectionDetected -= AppServiceOnDisconnectionDetected;
            }
            TryClose();
        }
            #endregion
    }
}
