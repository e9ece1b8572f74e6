/*
 * Toolbar view model for the base station of a point-to-point link. Configure opens the BTS
 * configuration dialog, unless the local CPE and this BTS sit on opposite sides of the agent
 * version threshold. Deactivate asks for confirmation, switches the BTS to standby over SNMP, and
 * then sends a request whose callback reports any failure. The base-class availability checks are
 * widened so that alarms and reset also work in Standby.
 */
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels;


namespace PelveTro.MainScreen.ViewModels
{
    public class PointToPointToolBarBtsViewModel : DeviceViewModel<IBtsPtp>
    {
        private readonly IPtpDataLayer _dataLayer;
       

        #region Constructor

        public PointToPointToolBarBtsViewModel(IBtsPtp device)
            : base(device)
        {
            // The PTP layer is captured once; OpenSiteConfigurationBts reads its local device at
            // call time.
            _dataLayer = IoC.Get<IDataAccess>().PtpDataLayer;
        }

        #endregion

        #region Commands

        public ICommand ConfigureCommand
        {
            get
            {
                return ActionCommand.When(
                                () => Model.IsAccessible)
                                .Do(OpenSiteConfigurationBts);
            }
        }

        public ICommand DeactivateCommand
        {
            get
            {
                // Enabled only when the listed read-only flags allow it. The command is
                // re-evaluated whenever the model raises a Status change.
                return ActionCommand.When(
                                () => IsDeactivateAvailable(eReadOnlyStates.ReadOnly
                                | eReadOnlyStates.UnsupportedOperationalControl | eReadOnlyStates.UnsupportedOperationalMode
                                | eReadOnlyStates.OnMaintenance | eReadOnlyStates.IncompatibleSwad | eReadOnlyStates.SWADConfirmation))
                                .Do(Deactivate)
                                .RequeryOnPropertyChanged(Model, "Status");
            }
        }

        #endregion

        #region Private Helpers

        private bool IsDeactivateAvailable(eReadOnlyStates st)
        {
            // Requires a model that is accessible and not already Inactive. The state masked with
            // st must equal Supported, so only the flags in st are examined.
            return Model != null
                && Model.Status != BLConsts.eBtsStates.Inactive
                && Model.IsAccessible
                && ((Model.ReadOnlyModeState & st) == eReadOnlyStates.Supported)
                ;
        }

        private void Deactivate()
        {
            string str1 = string.Format("Are you sure you want to Deactivate the {0}?\nAll services will be stopped.",
                GlobalResource.PtPHbsName);

            // A broadcast IP address selects the dialog variant that is given the device serial
            // number. Both dialogs return the user's button choice.
            MessageBoxResult result = IoC.Get<IRuntimeSettings>().IpAddress.Equals("255.255.255.255")
                ? MessageBoxViewModel.ShowBroadcastWithSerialMessage(str1, Model.Product.SerialNumber,
                                                                     GlobalResource.PtPHbsName + " Deactivation")
                : MessageBoxViewModel.Show(str1, GlobalResource.PtPHbsName + " Deactivation",
                                           MessageBoxButton.YesNo, MessageBoxImage.Exclamation);

            if (result == MessageBoxResult.Yes)
            {
                ErrorLogger.addToLog("Execute action", "Deactivate Bts");
                // The op mode is set to Standby, hot only, before the follow-up request; that
                // request's outcome arrives in DeactivationCallback.
                Model.SetAttributeData(MibAttributes.BtsOpMode, (int)eAvailableBtsModes.Standby, eSnmpSetMode.OnlyHot);
                Model.SetDataRequest(BLConsts.eMPBLInterrupts.sBtsAutoBite, DeactivationCallback);
            }
        }

        internal void DeactivationCallback(LogoFX.Async.AsyncResponceEventArgs<IUIResponse> e)
        {
            // A missing response or an error shows the generic set-failed message. A response with
            // a non-success SNMP status gets the deactivation failure message. Success shows
            // nothing.
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, "Internal Error");
                return;
            }

            if (e.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.Success)
                MessageBoxViewModel.Show(GlobalResource.PtPHbsName + " deactivation failed.",
                    GlobalResource.PtPHbsName + " Deactivation");
        }

        private void OpenSiteConfigurationBts()
        {
            if (_dataLayer.LocalDevice is ICpe)
            {
                var cpe = _dataLayer.LocalDevice as ICpe;

                // Blocks only a mixed pair. With a CPE at or above the minimum agent version and a
                // BTS below it, or the reverse, the upgrade notice is shown and no dialog opens.
                // If both are above or both are below, the check passes. The check is skipped when
                // the local device is not a CPE.
                if (((cpe.Support.AgentVersion >= GlobalConsts.PTP_MLMD_PS_MIN_AGENT_VERSION &&
                     Model.Support.AgentVersion < GlobalConsts.PTP_MLMD_PS_MIN_AGENT_VERSION)
                     ||
                        (Model.Support.AgentVersion >= GlobalConsts.PTP_MLMD_PS_MIN_AGENT_VERSION &&
                          cpe.Support.AgentVersion < GlobalConsts.PTP_MLMD_PS_MIN_AGENT_VERSION)))
                {
                    MessageBoxViewModel.Show(GlobalResource.RequiresSoftwareUpgradePtp, "Info", MessageBoxButton.OKCancel);
                    return;
                }
            }
            IoC.Get<IWindowManager>().ShowDialog(new BtsPtPConfigurationViewModel(Model));
        }

        #endregion

        #region Base class overrides

        protected override bool IsActiveAlarmsAvailable()
        {
            if (Model == null)
                return false;

            // Standby counts as available even when the device is not accessible.
            return Model.IsAccessible || Model.Status == BLConsts.eBtsStates.Standby;
        }

        protected override bool IsResetAvailable(eReadOnlyStates st)
        {
            if (Model == null)
                return false;
            // Uses the same accessibility rule as alarms, and the read-only state masked with st
            // must also equal Supported.
            return (Model.IsAccessible || Model.Status == BLConsts.eBtsStates.Standby) && (Model.ReadOnlyModeState & st) == eReadOnlyStates.Supported;
        }

        #endregion
    }
}
