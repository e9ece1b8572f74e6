/*
 * Backs the point-to-point main screen, built on a data layer that exposes a local device, a
 * remote device, a base station (Bts) and a subscriber unit (Cpe). The constructor relies on the
 * base class having set Model, then creates two toolbar view models that become the left and right
 * config parts. Activation opens a wizard for the base station. Registration checks the Cpe's
 * antenna alignment state and may show a confirmation dialog. It then sends a service operation to
 * the base station through DeviceMonitorViewModelBase.SetOperation. SetCallback reports failures
 * and updates a cookie on the Cpe.
 */
using AntennaAlignment = WmuxDALIntefaces.AntennaAlignment;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using PelveTro.Dialogs.ViewModels.PointToPoint;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// PTP view model
    /// </summary>
    public class PointToPointCentreViewModel : ObjectViewModel<IPtpDataLayer>
    {
        /// <summary>
        /// Read-only bits that disable the commands when any of them is set on the base station;
        /// both commands also add ObserverReadOnly to this mask.
        /// </summary>
        private const eReadOnlyStates ALL_READ_ONLY_STATES = eReadOnlyStates.OperatorReadOnly | eReadOnlyStates.InstallerReadOnly | eReadOnlyStates.DisplaySiteTelnet | eReadOnlyStates.DisplaySiteSerial;

        /// <summary>
        /// Caption used by every registration failure message box in this class.
        /// </summary>
        private readonly string HSU_REGISTRATION = GlobalResource.PtPHsuName + " Registration";

        /// <summary>
        /// PTP view model
        /// </summary>
        /// <param name="layer">IPtpDataLayer</param>
        public PointToPointCentreViewModel(IPtpDataLayer layer)
            : base(layer)
        {
            // Resolved from the IoC container before SetCommands, which reads Model and so depends
            // on the base constructor having assigned it.
            RuntimeSettings = IoC.Get<IRuntimeSettings>();
            SetCommands();
        }

        /// <summary>
        /// Get/set RuntimeSettings property
        /// </summary>
        public IRuntimeSettings RuntimeSettings { get; private set; }

        /// <summary>
        /// Toolbar for whichever device is local: the base-station toolbar when LocalDevice is an
        /// IBts, otherwise the Cpe toolbar.
        /// </summary>
        public ObjectViewModel LeftConfigPart { get; set; }

        /// <summary>
        /// Always the opposite toolbar type from LeftConfigPart, so each side shows one of the two
        /// devices.
        /// </summary>
        public ObjectViewModel RightConfigPart { get; set; }

        public string LocalDeviceTitle
        {
            // Chosen by runtime type: the HBS name if LocalDevice implements IBtsPtp, otherwise
            // the HSU name.
            get { return (Model.LocalDevice is IBtsPtp) ? GlobalResource.PtPHbsName : GlobalResource.PtPHsuName; }
        }

        public string RemoteDeviceTitle
        {
            // Same rule as LocalDeviceTitle, applied to RemoteDevice.
            get { return (Model.RemoteDevice is IBtsPtp) ? GlobalResource.PtPHbsName : GlobalResource.PtPHsuName; }
        }

        /// <summary>
        /// Command for HBS activation process starting point
        /// </summary>
        public ICommand ActivationCommand
        {
            get
            {
                // Each read builds a new command. It is enabled only while the base station
                // exists, is accessible and has none of the masked read-only bits. On execute it
                // logs a trace entry and opens the activation wizard modally, casting Bts to
                // IBtsPtp.
                return ActionCommand.When(() => IsActivationAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.ObserverReadOnly)).Do(() =>
                                                  {
                                                      ErrorLogger.addToLog("Open dialog", "Activation wizard", LogLevel.Trace);
                                                      IoC.Get<IWindowManager>().ShowDialog(new ActivationWizardViewModel((IBtsPtp)Model.Bts));
                                                  });
            }
        }

        /// <summary>
        /// Command for HSU registration process starting point
        /// </summary>
        public ICommand RegisterCommand
        {
            // Uses the same read-only mask as activation. The remaining conditions are in
            // IsRegistrationAvailable.
            get { return ActionCommand.When(() => IsRegistrationAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.ObserverReadOnly)).Do(InvokeRegisterCpe); }
        }

        private void InvokeRegisterCpe()
        {
            // A null model makes executing the command a no-op.
            if (Model == null)
                return;

            // Rechecks at execution time the five alignment states that also disable the command.
            // Here they show a message instead of registering.
            switch (Model.Cpe.Antenna.AntennaAlignmentState)
            {
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_SYSTEM_NOT_INITIALIZED:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_ALIGNMENT_ERROR:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_ALIGNMENT_STATUS_UNKNOWN:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_TRACKING_DEV_NOT_FOUND:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_SYSTEM_SHUTDOWN:
                    {
                        MessageBoxViewModel.Show("Antenna alignment is not performed", "Registration", MessageBoxButton.OK, MessageBoxImage.None);
                        break;
                    }
                default:
                    // With an internal antenna, or when the base station allows Cpe replacement,
                    // the user must confirm through a dialog before registering. In every other
                    // case registration starts at once.
                    if (Model.Cpe.Antenna.AntennaType == GlobalConsts.eAntennaType.Internal ||
                        Model.Bts.IsCpeReplaceAllowed)
                    {
                        // The MAC is captured before the dialog opens so the callback can detect a
                        // change. For example, "A" before and "B" after leads to the sync failure
                        // message rather than registration.
                        var initialMac = Model.Cpe.Product.MacAddress;
                        IoC.Get<IWindowManager>().ShowDialog(
                            new RegisterCpePointToPointViewModel(() =>
                                                                     {
                                                                         // Registers only if the MAC is still non-empty and
                                                                         // identical to the captured one.
                                                                         if (!string.IsNullOrEmpty(Model.Cpe.Product.MacAddress) && Model.Cpe.Product.MacAddress.Equals(initialMac))
                                                                             RegisterDevice();
                                                                         else // mac from database isn't set or was changed
                                                                             MessageBoxViewModel.Show(GlobalResource.deviceSyncRegistrationFail, "MessageBox", MessageBoxButton.OK, MessageBoxImage.None);
                                                                     }));
                    }
                    else
                    {
                        RegisterDevice();
                    }
                    break;

            }
        }

        /// <summary>
        /// Both devices must be accessible; otherwise only the failure message is shown. The
        /// operation is built from the Cpe's MAC, name and location, with a fixed "0,0"
        /// geolocation.
        /// </summary>
        private void RegisterDevice()
        {
            IBtsPtp bts = Model.Bts;
            ICpePtp cpe = Model.Cpe;

            if (cpe.IsAccessible && bts.IsAccessible)
            {
                // Gen4 base stations get the extended add-with-payload operation, carrying
                // downlink and uplink resource counts, an ABR resource type and best-effort delay
                // sensitivity. Older ones get add-or-set with downlink and uplink time-slot
                // counts.
                if (bts.Support.Gen4Supported)
                {
                    DeviceMonitorViewModelBase.SetOperation(bts, SetCallback,
                                    new BLConsts.CpeOperationCmd
                                        {
                                            Operation = GlobalConsts.CpeOperation.CGO_ADD_SM_EX_WITH_PAYLOAD,
                                            MacAddress = cpe.Product.MacAddress,
                                            AntTxMode = 3,
                                            MirUL = 0,
                                            MirDL = 0,
                                            ResourcesDl = 1000,
                                            ResourcesUl = 1000,
                                            Name = cpe.Name,
                                            Location = cpe.Location,
                                            GeoLocation = "0,0",
                                            Parameter = 1,
                                            HsuResourceType = BLConsts.HsuResourceTypes.ABR,
                                            DelaySensitivity = BLConsts.HsuDelaySensitivities.BestEffort
                                        });
                }
                else
                {
                    DeviceMonitorViewModelBase.SetOperation(bts, SetCallback,
                        new BLConsts.CpeOperationCmd
                        {
                            Operation = GlobalConsts.CpeOperation.CGO_ADD_OR_SET,
                            MacAddress = cpe.Product.MacAddress,
                            AntTxMode = 3,
                            MirUL = 0,
                            MirDL = 0,
                            NumOfTS = 64,
                            NumOfTSUL = 64,
                            Name = cpe.Name,
                            Location = cpe.Location,
                            GeoLocation = "0,0",
                            Parameter = 1
                        });
                }
            }
            else
            {
                // The message box is marshalled to the UI thread.
                Dispatch.OnUiThread(() => MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, HSU_REGISTRATION, MessageBoxButton.OK, MessageBoxImage.Asterisk));
            }
        }

        /// <summary>
        /// A null event or one carrying an Error shows the failure message. The cookie update that
        /// follows runs whenever the Cpe is accessible, whatever the outcome.
        /// </summary>
        private void SetCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev == null || ev.Error != null)
                Dispatch.OnUiThread(() => MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, HSU_REGISTRATION, MessageBoxButton.OK, MessageBoxImage.Asterisk));
            if (Model.Cpe.IsAccessible)
                Model.Cpe.UpdateCookieValue(GlobalConsts.eGeneralCookie5K.COOKIE_STATE, GlobalConsts.SubProjectTypes.PTP);
        }

        /// <summary>
        /// CanExecute command property
        /// </summary>
        /// <param name="st">eReadOnlyStates</param>
        /// <returns>Returns true when conditions are met</returns>
        private bool IsRegistrationAvailable(eReadOnlyStates st)
        {
            // Disabled when the Cpe is missing or not accessible, when its link state is anything
            // but UNREGISTERED, when the base station has any masked read-only bit, or when the
            // Cpe has no product or MAC.
            if (Model.Cpe == null
                || !Model.Cpe.IsAccessible
                || Model.Cpe.LinkState != BLConsts.eCpeStates.UNREGISTERED
                || (Model.Bts.ReadOnlyModeState & st) != 0
                || Model.Cpe == null || Model.Cpe.Product == null || Model.Cpe.Product.MacAddress == null)
            {
                return false;
            }
            // The last gate is the antenna alignment state: the five listed states disable the
            // command and every other state enables it.
            switch (Model.Cpe.Antenna.AntennaAlignmentState)
            {
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_SYSTEM_NOT_INITIALIZED:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_ALIGNMENT_ERROR:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_ALIGNMENT_STATUS_UNKNOWN:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_TRACKING_DEV_NOT_FOUND:
                case WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.ALIGNMENT_MGT_SYSTEM_SHUTDOWN:
                    return false;
                default:
                    return true;
            }
        }

        /// <summary>
        /// Fill command property
        /// </summary>
        private void SetCommands()
        {
            // Placement is decided by testing LocalDevice against IBts, not IBtsPtp as the title
            // properties do.
            LeftConfigPart = !(Model.LocalDevice is IBts) ? new PointToPointToolBarCpeViewModel(Model.Cpe) :
                (ObjectViewModel)(new PointToPointToolBarBtsViewModel(Model.Bts));

            RightConfigPart = !(Model.LocalDevice is IBts) ? (ObjectViewModel)(new PointToPointToolBarBtsViewModel(Model.Bts)) :
                new PointToPointToolBarCpeViewModel(Model.Cpe);
        }

        /// <summary>
        /// Determines if activation command is enable
        /// </summary>
        /// <param name="st">eReadOnlyStates</param>
        /// <returns>Returns true when activation is available</returns>
        private bool IsActivationAvailable(eReadOnlyStates st)
        {
            // The null test comes first so the accessibility and read-only checks are never
            // reached on a missing base station.
            return Model.Bts != null && Model.Bts.IsAccessible && (Model.Bts.ReadOnlyModeState & st) == 0;
        }
    }
}
