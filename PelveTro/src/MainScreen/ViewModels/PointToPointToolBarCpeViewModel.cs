/*
 * Toolbar for the subscriber unit in the point-to-point view, offering site configuration,
 * deregistration and link suspend commands. The constructor takes the data layer from the IoC
 * container and keeps its base station, which later checks and requests use. Deregistration
 * confirms with the user, then SetOperation writes a service command string to the base station
 * and raises a service-request interrupt with AsyncResponce as callback. Command availability
 * depends on the base station's status and read-only bits and on the subscriber's link state. The
 * deregister and link-suspend commands re-query whenever the model raises a LinkState change.
 */
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// DeviceViewModel for CPE
    /// </summary>
    public class PointToPointToolBarCpeViewModel : DeviceViewModel<ICpePtp>
    {
        // The read-only states in which the toolbar's device commands are not offered (as the command services).
        private const eReadOnlyStates ALL_READ_ONLY_STATES = (eReadOnlyStates)121;

        /// <summary>
        /// Read once in the constructor; later changes to the data layer's Bts are not reflected
        /// here.
        /// </summary>
        private readonly IPtpDataLayer _dataLayer;
        private readonly IBtsPtp _bts;

        /// <summary>
        /// DeviceViewModel for CPE ctor
        /// </summary>
        /// <param name="device">Device</param>
        public PointToPointToolBarCpeViewModel(ICpePtp device) :
            base(device)
        {
            _dataLayer = (IoC.Get<IDataAccess>()).PtpDataLayer;
            _bts = _dataLayer.Bts;
        }

        /// <summary>
        /// Command for bringing configuration dialog
        /// </summary>
        public ICommand ConfigureCommand
        {
            // Enabled only while the subscriber is accessible.
            get { return ActionCommand.When(() => Model.IsAccessible).Do(OpenSiteConfiguration); }
        }

        /// <summary>
        /// Command for deregistration
        /// </summary>
        public ICommand DeregisterCommand
        {
            get
            {
                // RequeryOnPropertyChanged re-evaluates the condition whenever the model reports a
                // LinkState change, so the button follows registration changes.
                return ActionCommand.When(() => IsDeregisterAvailable(ALL_READ_ONLY_STATES)).
                    Do(() => DeregisterDevice(Model, AsyncResponce)).RequeryOnPropertyChanged(Model, "LinkState");
            }
        }

        /// <summary>
        /// Command for bringing link suspend dialog
        /// </summary>
        public ICommand LinkSuspendCommand
        {
            get
            {
                // Opens the link suspend dialog modally with the cached base station and this
                // subscriber.
                return ActionCommand.When(() => IsLinkSuspendAvailable(ALL_READ_ONLY_STATES)).
                    Do(() => IoC.Get<IWindowManager>().ShowDialog(new LinkSuspendViewModel(_bts, Model))).
                     RequeryOnPropertyChanged(Model, "LinkState");
            }
        }

        /// <summary>
        /// Determines if the BTS status is "Transmitting & Receiving"
        /// </summary>
        /// <returns>true when the status is correct, false otherwise</returns>
        private bool BtsTranceiving
        {
            get
            {
                if (_bts == null)
                {
                    return false;
                }
                var status = _bts.Status;
                // Only the two active states count; every other status, or a missing base station,
                // yields false.
                return (status == BLConsts.eBtsStates.ACTIVE_MANUAL || status == BLConsts.eBtsStates.ACTIVE_AUTO);
            }
        }

        /// <summary>
        /// Displays SiteConfigurationWindow
        /// </summary>
        private void OpenSiteConfiguration()
        {
            // With a base station as local device, a software-upgrade notice replaces the dialog
            // when exactly one side reports an agent version of 3210 or more. For example, 3300 on
            // the base station and 3100 on the subscriber shows the notice.
            if (_dataLayer.LocalDevice is IBts)    // if local device is BTS
            {
                var bts = _dataLayer.LocalDevice as IBts;
                if ((bts.Support.AgentVersion >= 3210 && Model.Support.AgentVersion < 3210)
                    || (Model.Support.AgentVersion >= 3210 && bts.Support.AgentVersion < 3210))
                    MessageBoxViewModel.Show(GlobalResource.RequiresSoftwareUpgradePtp, "Info", MessageBoxButton.OKCancel, MessageBoxImage.None);
                else
                {
                    IoC.Get<IWindowManager>().ShowDialog(new CpeConfigurationViewModel(Model));
                }
            }
            else
            {
                // With the subscriber local, the normal configuration dialog is used while the
                // base station is reachable, otherwise the direct configuration dialog.
                if (_bts.IsAccessible)
                {
                    IoC.Get<IWindowManager>().ShowDialog(new CpeConfigurationViewModel(Model));
                }
                else
                {
                    IoC.Get<IWindowManager>().ShowDialog(new CpeDirectConfigurationViewModel(Model));
                }
            }
        }

        /// <summary>
        /// CanExecute command property
        /// </summary>
        /// <param name="st">eReadOnlyStates</param>
        /// <returns>Returns true when conditions are met</returns>
        private bool IsDeregisterAvailable(eReadOnlyStates st)
        {
            // BtsTranceiving is evaluated first and returns false for a null _bts.
            // Short-circuiting therefore keeps the ReadOnlyModeState access from running on null.
            return BtsTranceiving
                   && CheckLinkStateFoDeregister()
                   && (_bts.ReadOnlyModeState & st) == 0;
        }

        /// <summary>
        /// Determines if the LinkState allows deregistration (not unregistered, disassociated or In Registration)
        /// </summary>
        /// <returns>true when the status is correct, false otherwise</returns>
        private bool CheckLinkStateFoDeregister()
        {
            // A lost-sync link may be deregistered only when the base station allows Cpe
            // replacement.
            if (Model.LinkState == BLConsts.eCpeStates.DISASSOCIATED_LOST_SYNC)
            {
                return _bts.IsCpeReplaceAllowed;
            }
            // Otherwise any state except unregistered, disassociated or in registration permits
            // deregistration.
            return Model.LinkState != BLConsts.eCpeStates.UNREGISTERED && Model.LinkState != BLConsts.eCpeStates.DISSASSOCIATED && Model.LinkState != BLConsts.eCpeStates.IN_REGISTRATION;
        }

        /// <summary>
        /// Deregister base station
        /// </summary>
        /// <param name="cpe">selected CPE object</param>
        /// <param name="callback">callback function</param>
        internal void DeregisterDevice(ICpe cpe, ResultCallback<IUIResponse> callback)
        {
            var operation = "Deregister " + GlobalResource.PtPHsuName;
            // An already unregistered subscriber gets a notice and no command is sent.
            if (cpe.LinkState == BLConsts.eCpeStates.UNREGISTERED)
            {
                MessageBoxViewModel.Show(GlobalResource.PtPHsuName + " already unregistered.", operation, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }
            const string sectorIdMsg = "Preserve Sector ID in SU on Deregister command";
            bool isChecked;
            const string sectorIdTip = "Important: If option is checked, after Deregistration, this SU can be synced ONLY to this BS (its Sector-ID is kept)";

            // The dialog returns the user's choice for preserving the Sector ID through isChecked.
            // Any result other than OK cancels the deregistration.
            if (MessageBoxViewModel.ShowDeregisterMessage(GlobalResource.SureWantToDeregister, operation, MessageBoxButton.OKCancel, MessageBoxImage.Question, sectorIdMsg, sectorIdTip, out isChecked)
                != MessageBoxResult.OK)
                return;

            SetOperation(callback,
                         new BLConsts.CpeOperationCmd
                         {
                             Operation = GlobalConsts.CpeOperation.CGO_UNREGISTER,
                             CpeId = cpe.IsAccessible ? "-1" : cpe.CpeId.ToString(),
                             MacAddress = cpe.Product.MacAddress,
                             Parameter = UiHelper.GetDeregisterCommandParam(_bts, cpe, isChecked)
                         });
        }

        /// <summary>
        /// Checks callback for failure and reports it
        /// </summary>
        /// <param name="e">AsyncResponse</param>
        private void AsyncResponce(AsyncResponceEventArgs<IUIResponse> e)
        {
            const string deregisterCPE = "Deregister CPE";
            // Failure is a null event or one carrying an Error. The trace line is written only
            // when the event exists, because it reads e.Error.
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, deregisterCPE, MessageBoxButton.OK, MessageBoxImage.None);
                if (e != null)
                {
                    System.Diagnostics.Trace.WriteLine("ERROR: Callback received with an Error. " + e.Error.Exception);
                }
            }
        }

        /// <summary>
        /// CanExecute command property
        /// </summary>
        /// <param name="st">eReadOnlyStates</param>
        /// <returns>Returns true when conditions are met</returns>
        private bool IsLinkSuspendAvailable(eReadOnlyStates st)
        {
            // Requires an UNREGISTERED link and none of the masked read-only bits. Unlike
            // deregistration, it checks those bits on the subscriber itself rather than on the
            // base station.
            return Model.LinkState != BLConsts.eCpeStates.DISASSOCIATED_LOST_SYNC &&
                   Model.LinkState == BLConsts.eCpeStates.UNREGISTERED && (Model.ReadOnlyModeState & st) == 0;
        }

        /// <summary>
        /// Executes update
        /// </summary>
        public void UpdateButtonStateMethod()
        {
            // Makes WPF re-query CanExecute for all commands, including those not tied to
            // LinkState changes.
            CommandManager.InvalidateRequerySuggested();
        }

        internal void SetOperation(ResultCallback<IUIResponse> callback, BLConsts.CpeOperationCmd cpeOperationCmd)
        {
            // The command string must be stored on the base station before the interrupt is
            // raised, since the service request acts on that attribute.
            _bts.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOperationCmd.ToString());
            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.INT_SERVICE_REQUEST, callback);
        }

        protected override bool IsActiveAlarmsAvailable()
        {
            if (Model == null)
                return false;
            // Available when the subscriber is accessible or its Status equals the IN_REGISTRATION
            // value of the base-station state enum.
            return Model.IsAccessible || Model.Status == BLConsts.eBtsStates.IN_REGISTRATION;
        }

        protected override bool IsResetAvailable(eReadOnlyStates st)
        {
            if (Model == null)
                return false;
            // Uses the same accessibility rule as active alarms, and also requires none of the
            // given read-only bits on the subscriber.
            return (Model.IsAccessible || Model.Status == BLConsts.eBtsStates.IN_REGISTRATION) && (Model.ReadOnlyModeState & st) == 0;
        }
    }
}
