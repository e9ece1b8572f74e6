/*
 * Supplies the menu commands for a remote CPE (HSU) device shown in the map, with Reset the one
 * command here that has a path for a multi-device selection. InitiateCommands builds the ordered
 * CommandItem list and adds Align Antenna Beams and Authorization now only when the device and BTS
 * capabilities allow them. Each command pairs an availability predicate with an action that opens
 * a dialog or sends a request to the sector BTS. The predicates usually combine single selection,
 * the CPE link state, whether the BTS is transmitting and the device's masked read-only state. The
 * BTS is looked up once in the constructor and shared by all predicates and actions, and most
 * commands are re-evaluated when Restriction changes.
 */
using MapServiceRestriction = WmuxCommonCS.GlobalConsts.SelectionRestriction;
using AntennaAlignment = WmuxDALIntefaces.AntennaAlignment;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Caliburn.Micro;
using LogoFX.Infra;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxCommonCS.Properties;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using BraveRo;
using BraveRo.Dialogs.ViewModels;
using System.Windows;
using System.Diagnostics;
using System.Windows.Threading;
using IServiceLocator = WmuxDALIntefaces.IServiceLocator;

namespace PelveTro.Extensions
{
    internal class CpeRemoteCommandsService : DeviceCommandServiceBase
    {
        /// <summary>
        /// Title for the deregistration message boxes, shared by the instance error callback and
        /// the static DeregisterDevice.
        /// </summary>
        private const string DEREGISTER_HSU = "Deregister HSU";
        /// <summary>
        /// Sector BTS resolved once at construction. It stays null if that lookup throws, and
        /// BtsTranceiving and IsRegisterAvailable test for null before using it.
        /// </summary>
        protected readonly IBtsSector _bts;

        public CpeRemoteCommandsService(IDevice device)
            : base(device)
        {
            // A failing lookup is only logged, not rethrown, so the service is still built and its
            // predicates can run without a BTS.
            try
            {
                _bts = IoC.Get<IDataAccess>().Sector.Bts;
            }
            catch (Exception e)
            {
                GlobalMethods.Log(e.Message, false);
            }
        }

        /// <summary>
        /// Decides whether Align Antenna Beams is enabled. It needs a single selection, a device
        /// read-only state that equals Available once masked with the given flags, and
        /// AlignAntennaBeamsSupported on the device. The result returned at the end also needs the
        /// link state to be CpeRegistered.
        /// </summary>
        private bool IsAlignAntennaBeamsAvailable(eReadOnlyStates state)
        {
            if (!IsSingleSelection)
            {
                return false;
            }
            // The cast happens only after the single-selection check, so multi-selection never
            // reaches it.
            var cpe = (ICpeRemote)_device;
            if ((_device.ReadOnlyModeState & state) != eReadOnlyStates.Available)
            {
                return false;
            }
            if (!((ISupportCpe)cpe.Support).AlignAntennaBeamsSupported)
            {
                return false;
            }
            if (cpe.LinkState == BLConsts.eCpeStates.CpeRegistering)
            {
                if (cpe.NumOfResources.DownLink <= 10 || cpe.NumOfResources.UpLink <= 10)
                {
                    return false;
                }
            }
            return cpe.LinkState == BLConsts.eCpeStates.CpeRegistered;
        }

        /// <summary>
        /// True only while the BTS status is BtsServiceUp or Standby, and false when no BTS was
        /// resolved. The register, deregister, replace, authorization and update-service predicates
        /// all depend on it.
        /// </summary>
        protected bool BtsTranceiving
        {
            get
            {
                if (_bts == null)
                {
                    return false;
                }
                return (_bts.Status == BLConsts.eBtsStates.BtsServiceUp
                    || _bts.Status == BLConsts.eBtsStates.Standby);
            }
        }

        /// <summary>
        /// Each read of a command property builds a new ActionCommand. RequeryOnPropertyChanged
        /// re-runs the When predicate whenever this service raises a change for Restriction, so the
        /// menu item's enabled state follows the current selection restrictions.
        /// </summary>
        public ICommand RegisterCommand
        {
            get
            {
                // This mask also includes ServiceSubsystemUnavailable, which the align, suspend
                // and authorization masks leave out.
                return ActionCommand.When(() => IsRegisterAvailable(eReadOnlyStates.Available | eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.HWSubsystemUnavailable | eReadOnlyStates.ServiceSubsystemUnavailable))
                    .Do(() => Register(_device))
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand ConfigureCommand
        {
            get
            {
                return ActionCommand.When(() => IsSingleSelection)
                    .Do(() => IoC.Get<IWindowManager>().ShowDialog(new CpeConfigurationViewModel(_device)))
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand AlignAntennaBeamsCommand
        {
            get
            {
                return ActionCommand.When(() => IsAlignAntennaBeamsAvailable(eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.HWSubsystemUnavailable | eReadOnlyStates.Available))
                    .Do(() =>
                            IoC.Get<IWindowManager>().ShowDialog(new AlignAntennaBeamsViewModel((ICpeRemote)_device)))
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand AuthorizationNowCommand
        {
            get
            {
                // This command and DeregisterCommand pass no Restriction requery, so only the
                // command framework's own re-checks update them.
                return ActionCommand.When(() => AuthorizationNowAvailable(eReadOnlyStates.HWSubsystemUnavailable | eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.Available))
                    .Do(SendAuthorizationNowRequest);
            }
        }

        public ICommand ReplaceCommand
        {
            get
            {
                return ActionCommand.When(() => IsReplaceAvailable(eReadOnlyStates.Available | eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.HWSubsystemUnavailable | eReadOnlyStates.ServiceSubsystemUnavailable))
                    .Do(() => IoC.Get<IWindowManager>().ShowDialog(new ReplaceCpeViewModel(_device as ICpeRemote)))
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand LinkSuspendCommand
        {
            get
            {
                return ActionCommand.When(() => IsLinkSuspendAvailable(eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.HWSubsystemUnavailable | eReadOnlyStates.Available))
                    .Do(() =>
                         IoC.Get<IWindowManager>().ShowDialog(new LinkSuspendViewModel(_bts, _device as ICpeRemote)))
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand DeregisterCommand
        {
            get
            {
                // AsyncResponce is handed over as the result callback for the deregistration.
                return ActionCommand.When(() => IsSingleSelection && IsDeregisterAvailable(eReadOnlyStates.Available | eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.HWSubsystemUnavailable))
                    .Do(() => DeregisterDevice(_device as ICpeRemote, AsyncResponce));
            }
        }

        public ICommand ChangeBandCommand
        {
            get
            {
                return ActionCommand.When(() => IsSingleSelection)
                    .Do(() =>
                        {
                        })
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand PerformanceCommand
        {
            get
            {
                return ActionCommand.When(IsPerfMonAvailable)
                    .Do(ShowPerfMonWindow)
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand EstimateThroughputCommand
        {
            get
            {
                return ActionCommand.When(() => IsEstimateThroughputAvailable(eReadOnlyStates.Available | eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.HWSubsystemUnavailable))
                    .Do(EstimateTput)
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        /// <summary>
        /// The dialog depends on the BTS generation. A Gen4 BTS allows only one speed test per
        /// sector at a time, while older BTS types go straight to the estimate dialog.
        /// </summary>
        private void EstimateTput()
        {
            ErrorLogger.addToLog("Open dialog", "Estimate t-put from Hsu", LogLevel.Low);
            if (_bts.Support.Gen4Supported)
            {
                // This scans every CPE in the sector, not only this device. A single CPE reporting
                // TxOpMode 2 blocks a new test and shows the already-under-estimation message
                // instead.
                if (IoC.Get<IDataAccess>().Sector.Cpes.Any(cpe => cpe.Throughput.TxOpMode == 2))
                {
                    MessageBoxViewModel.Show("HBS already under t-put estimation.",
                                             GlobalResource.genMsg_estimatedThroughputMenu);
                }
                else
                {
                    IoC.Get<IWindowManager>()
                        .ShowDialog(new SpeedTestViewModel(_bts, _device as ICpe));
                }
            }
            else
            {
                IoC.Get<IWindowManager>().ShowDialog(new EstimateTputViewModel(_bts, _device));
            }
        }

        public ICommand SpectrumViewCommand
        {
            get
            {
                return
                    ActionCommand.When(() => IsSingleSelection)
                        .Do(() =>
                                {
                                })
                        .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        /// <summary>
        /// Overrides the base reset. A single selection resets this device directly, and a
        /// multi-selection goes through a confirmation prompt and the map service.
        /// </summary>
        public override ICommand ResetCommand
        {
            get
            {
                return ActionCommand.When(() => IsResetAvailable(eReadOnlyStates.Available | eReadOnlyStates.HWSubsystemUnavailable))
                    .Do(() =>
                        {
                            if (IsSingleSelection)
                            {
                                ResetDevice();
                            }
                            else
                            {
                                ResetSelectedDevices();
                            }
                        })
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        public ICommand UpdateServiceCommand
        {
            get
            {
                return ActionCommand.When(() => IsUpdateServiceAvailable(eReadOnlyStates.Available | eReadOnlyStates.DBaSubsystemUnavailable | eReadOnlyStates.HWSubsystemUnavailable | eReadOnlyStates.ServiceSubsystemUnavailable))
                    .Do(ShowUpdateServiceDialog)
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        /// <summary>
        /// Suspend needs a remote CPE in CpeRegistered state, a single selection and a device
        /// read-only state that equals Available once masked.
        /// </summary>
        private bool IsLinkSuspendAvailable(eReadOnlyStates st)
        {
            if (_device == null || !(_device is ICpeRemote))
            {
                return false;
            }
            return IsSingleSelection && (_device as ICpeRemote).LinkState == BLConsts.eCpeStates.CpeRegistered
                && (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available;
        }

        /// <summary>
        /// LinkStateIsRegisteredOrRegPassive comes from the base class. Unlike suspend, a passively
        /// registered CPE is accepted here as well.
        /// </summary>
        private bool IsEstimateThroughputAvailable(eReadOnlyStates st)
        {
            if (!(_device is ICpeRemote))
            {
                return false;
            }
            return IsSingleSelection && LinkStateIsRegisteredOrRegPassive
                && (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available;
        }

        /// <summary>
        /// Deregister also needs a transmitting BTS. CheckLinkStateFoDeregister rejects
        /// CpeRegistered and InheritedFromBts, and also CpeRegPassive when the BTS supports dynamic
        /// bandwidth allocation.
        /// </summary>
        private bool IsDeregisterAvailable(eReadOnlyStates st)
        {
            if (_device == null || !(_device is ICpeRemote))
            {
                return false;
            }
            return IsSingleSelection && BtsTranceiving && CheckLinkStateFoDeregister(_device as ICpeRemote)
                && (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available;
        }

        /// <summary>
        /// Replace needs every one of these: an unregistered CPE, a transmitting BTS with VLAN
        /// support, RADIUS authorization off and a mobility type that is neither Mobile nor
        /// ResidentialHsu.
        /// </summary>
        private bool IsReplaceAvailable(eReadOnlyStates st)
        {
            if (!IsSingleSelection)
            {
                return false;
            }
            var remoteCpe = (ICpeRemote)_device;
            return remoteCpe.LinkState == BLConsts.eCpeStates.CpeUnregistered
                && BtsTranceiving
                && ((ISupportMp)_bts.Support).VlanSuppoted
                && !IoC.Get<IDataAccess>().Sector.Bts.Radius.AuthorizationEnabled
                && remoteCpe.MobilityType != BLConsts.MobilityTypes.Mobile
                && remoteCpe.MobilityType != BLConsts.MobilityTypes.ResidentialHsu
                && (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available;
        }

        /// <summary>
        /// Register is never offered when RADIUS authorization is active. For example, a BTS with
        /// RadiusSupported true and AuthorizationEnabled true returns false here, and
        /// AuthorizationNowAvailable offers its command instead.
        /// </summary>
        private bool IsRegisterAvailable(eReadOnlyStates st)
        {
            if (!IsSingleSelection)
            {
                return false;
            }
            if (!(_device is ICpeRemote))
            {
                return false;
            }
            if (_bts == null || (_bts.Support.RadiusSupported && _bts.Radius.AuthorizationEnabled))
            {
                return false;
            }
            var state = (_device as ICpeRemote).Antenna.AntennaAlignmentState;
            // Only the Calibration1, Calibration2 and Coarse alignment states pass, plus a raw
            // value of -1. Any other alignment state returns false even when the link and BTS
            // conditions hold.
            if (BtsTranceiving && (_device as ICpeRemote).LinkState == BLConsts.eCpeStates.CpeRegistered
                && (state == AntennaAlignment.DeviceAlignmentStatuses.Calibration1
                    || state == AntennaAlignment.DeviceAlignmentStatuses.Calibration2
                    || state == AntennaAlignment.DeviceAlignmentStatuses.Coarse
                    || (int)state == -1))
            {

                return (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available;
            }
            return false;
        }

        /// <summary>
        /// This is the counterpart of the RADIUS gate in IsRegisterAvailable. It needs
        /// authorization enabled on a transmitting BTS and excludes mobility devices.
        /// </summary>
        private bool AuthorizationNowAvailable(eReadOnlyStates st)
        {
            if (!IsSingleSelection)
            {
                return false;
            }
            var remoteCpe = _device as ICpeRemote;
            if (remoteCpe == null)
            {
                return false;
            }
            return IsSingleSelection && BtsTranceiving && _bts.Radius.AuthorizationEnabled
                && !remoteCpe.IsMobilityDevice
                && (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available;
        }

        /// <summary>
        /// Result handler for deregistration. Success needs no action. A null or failed result
        /// shows the SET_FAILED message, and the exception is traced only when an argument object
        /// exists.
        /// </summary>
        private void AsyncResponce(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED,
                    DEREGISTER_HSU);
                if (e != null)
                {
                    Trace.WriteLine("ERROR: Callback received with an Error. " + e.Error.Exception);
                }
                return;
            }
        }

        /// <summary>
        /// Multi-selection reset. After a Yes answer the map service resets every selected device,
        /// and any other answer does nothing.
        /// </summary>
        private void ResetSelectedDevices()
        {
            if (MessageBoxViewModel.Show(GlobalResource.genMsgResetConfirmation,
                _settings.ManagerName, MessageBoxButton.YesNo, MessageBoxImage.Question)
                == System.Windows.MessageBoxResult.Yes)
            {
                IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>().ResetSelectedDevices();
            }
        }

        /// <summary>
        /// Runs before any registration dialog opens. It first checks the sector link limit, then
        /// the BTS resources for its generation, and only then picks the dialog.
        /// </summary>
        private void Register(IDevice device)
        {
            if (!(device is ICpeRemote))
            {
                return;
            }
            var secter = IoC.Get<IDataAccess>().Sector;
            // Counts the sector CPEs accepted by CheckLinkState and compares them with
            // MaxNumOfLinks for equality. For example, with MaxNumOfLinks 32 and 32 counted,
            // registration is refused.
            int numOfActiveDevice = secter.Cpes.Count(CheckLinkState);
            if (numOfActiveDevice == secter.Bts.MaxNumOfLinks)
            {
                MessageBoxViewModel.Show(GlobalResource.registrationOverLimitation,
                   "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return;
            }
            // Only one resource check runs, chosen in the order Gen4, dynamic bandwidth
            // allocation, Link32, then plain. A Gen4 BTS is refused only when the downlink
            // best-effort ratio is 100 and no best-effort HSU slots remain.
            if (_bts.Support.Gen4Supported)
            {
                if (_bts.BeRatio.DownlinkPercentage == 100 && _bts.MaxAvailableBeHsus == 0)
                {
                    MessageBoxViewModel.Show(GlobalResource.NoBeResourcesAvailable,
                    "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    return;
                }
            }
            else if (secter.Bts.Support.DynamicBandwidthAllocation)
            {
                // With dynamic bandwidth allocation, both directions need at least one free
                // resource, so DownLink 3 with UpLink 0 is still refused.
                if (_bts.NumOfResources.DownLink < 1 || _bts.NumOfResources.UpLink < 1)
                {
                    MessageBoxViewModel.Show(GlobalResource.RegistrationNotEnoughTimeslots,
                "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    return;
                }
            }
            else if (_bts.Support.Link32Supported)
            {
                // A Link32 BTS needs two free downlink resources. DownLink 1 is refused here,
                // while the plain branch below would accept it.
                if (_bts.NumOfResources.DownLink < 2)
                {
                    MessageBoxViewModel.Show(GlobalResource.RegistrationNotEnoughTimeslots,
                    "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    return;
                }
            }
            else if (_bts.NumOfResources.DownLink < 1)
            {
                MessageBoxViewModel.Show(GlobalResource.RegistrationNotEnoughTimeslots,
                "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return;
            }
            // A dual-polarization antenna opens the antenna-type dialog instead of a registration
            // dialog.
            if (((IHaveAntenna)device).Antenna.AntennaType == GlobalConsts.eAntennaType.DualPol)
            {
                IoC.Get<IWindowManager>()
                    .ShowDialog(new ConfigureAntennaTypeViewModel(_device as ICpeRemote));
            }
            else
            {
                // The dialog is chosen the same way ShowUpdateServiceDialog chooses it: Gen4
                // first, then dynamic bandwidth allocation, then the plain registration view.
                if (_bts.Support.Gen4Supported)
                {
                    IoC.Get<IWindowManager>()
                        .ShowDialog(new RegisterGen4CpeViewModel(_device as ICpeRemote));
                }
                else if (_bts.Support.DynamicBandwidthAllocation)
                {
                    IoC.Get<IWindowManager>()
                        .ShowDialog(new RegisterCpeDbaViewModel(_device as ICpeRemote));
                }
                else
                {
                    IoC.Get<IWindowManager>()
                        .ShowDialog(new RegisterCpeViewModel(_device as ICpeRemote));
                }
            }
        }

        /// <summary>
        /// Predicate for the count in Register. It excludes CpeRegistered and FailedRegistration,
        /// and also CpeRegPassive when the BTS supports dynamic bandwidth allocation.
        /// </summary>
        private bool CheckLinkState(ICpeRemote cpe)
        {
            if (_bts.Support.DynamicBandwidthAllocation)
            {
                return cpe.LinkState != BLConsts.eCpeStates.CpeRegistered 
                    && cpe.LinkState != BLConsts.eCpeStates.FailedRegistration
                    && cpe.LinkState != BLConsts.eCpeStates.CpeRegPassive;
            }
            else
            {
                return cpe.LinkState != BLConsts.eCpeStates.CpeRegistered 
                    && cpe.LinkState != BLConsts.eCpeStates.FailedRegistration;
            }
        }

        /// <summary>
        /// Same shape as CheckLinkState, but it excludes InheritedFromBts instead of
        /// FailedRegistration.
        /// </summary>
        private bool CheckLinkStateFoDeregister(ICpeRemote cpe)
        {
            if (_bts.Support.DynamicBandwidthAllocation)
            {
                return cpe.LinkState != BLConsts.eCpeStates.CpeRegistered
                    && cpe.LinkState != BLConsts.eCpeStates.InheritedFromBts
                    && cpe.LinkState != BLConsts.eCpeStates.CpeRegPassive;
            }
            else
            {
                return cpe.LinkState != BLConsts.eCpeStates.CpeRegistered
                    && cpe.LinkState != BLConsts.eCpeStates.InheritedFromBts;
            }
            
        }

        /// <summary>
        /// Builds an AuthenticateNow operation for this device's MAC address, using an empty string
        /// when the MAC is null. It writes the operation to the BTS service-command attribute and
        /// then issues a REQ_USER request.
        /// </summary>
        private void SendAuthorizationNowRequest()
        {
            var cpeOperationCmd = new BLConsts.CpeOperationCmd
            {
                Operation = GlobalConsts.CpeOperation.AuthenticateNow,
                MacAddress = _device.Product.MacAddress ?? String.Empty
            };
            // The command string is stored on the BTS before the request is issued.
            _bts.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOperationCmd.ToString());
            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.REQ_USER, ConfirmationCallBack);
        }

        /// <summary>
        /// The BTS result can arrive outside the UI thread, so the failure message box is
        /// dispatched onto it. A successful result shows nothing.
        /// </summary>
        private void ConfirmationCallBack(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                Dispatch.OnUiThread(() =>
                {
                    MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED,
                        "Internal Error");
                });
            }
        }

        /// <summary>
        /// Base list of eleven items in menu order. The optional items are inserted afterwards by
        /// position, so their indexes depend on this order.
        /// </summary>
        protected override void InitiateCommands()
        {
            _commandsList = new List<ICommandItem> 
            { 
                new CommandItem(RegisterCommand, "Register...", new RegisterIcon()),
                new CommandItem(ConfigureCommand, "Configure...", new ConfigureIcon()), 
                new CommandItem(RecentEventsCommand, "Recent Events", new  RecentEventsIcon()),
                new CommandItem(PerformanceMonitorCommand, "Performance Monitor", new PerformancoMonitorIcon()), 
                new CommandItem(ActiveAlarmsCommand, "Active Alarms", new ActiveAlarmsIcon()), 
                new CommandItem(EstimateThroughputCommand, "Estimated Throughput", new EstThroughputIcon()), 
                new CommandItem(UpdateServiceCommand, "Update Service...", new UpdateServiceIcon()),
                new CommandItem(LinkSuspendCommand, "Suspend...", new SuspendIcon()),
                new CommandItem(ReplaceCommand, "Replace...", new ReplaceIcon()),
                new CommandItem(ResetCommand, "Reset", new ResetIcon()),
                new CommandItem(DeregisterCommand, "Deregister...", new DeregisterIcon())
            };

            if (_device.Support.BsaModeSupported)
            {
                if (_device.GlobalData.BsaOperationMode == BsaOperationModes.Bsa)
                {
                    // Index 2 places Align Antenna Beams right after Configure. In BSA-capable
                    // devices it is shown only in Bsa operation mode.
                    _commandsList.Insert(2, new CommandItem(AlignAntennaBeamsCommand, "Align Antenna Beams...", new AntenaIcon())); 
                }
            }
            else
            {
                // Without BSA support, the item appears only when the raw alignment state is
                // neither -1 nor 0.
                if ((int)((ICpeRemote)_device).Antenna.AntennaAlignmentState != -1 && ((ICpeRemote)_device).Antenna.AntennaAlignmentState != 0)
                {
                    _commandsList.Insert(2, new CommandItem(AlignAntennaBeamsCommand, "Align Antenna Beams...", new AntenaIcon())); 
                }
            }
            if (_bts != null && _bts.Support.RadiusSupported && _bts.Radius.IsFeatureAllowed)
            {
                // Count - 2 always places the item just before Reset and Deregister. That is index
                // 9 with eleven items, or index 10 when Align Antenna Beams was added.
                _commandsList.Insert(_commandsList.Count - 2,
                new CommandItem(AuthorizationNowCommand, "Authorization now...", new AuthorizeNowIcon()));
            }
        }

        /// <summary>
        /// Performance needs a single remote CPE whose CpeId is above zero, so an id of 0 disables
        /// it.
        /// </summary>
        protected override bool IsPerfMonAvailable()
        {
            if (_device == null || !(_device is ICpeRemote))
            {
                return false;
            }
            return IsSingleSelection && (_device as ICpeRemote).CpeId > 0;
        }

        /// <summary>
        /// &amp;&amp; binds tighter than ||, so this reads as (multi-selection and reset-multiple
        /// not restricted) or (single, accessible device whose masked read-only state equals
        /// Available). Read-only mode disables both cases first.
        /// </summary>
        protected override bool IsResetAvailable(eReadOnlyStates st) 
        {
            if (_isReadOnlyModeActivated)
                return false;
            return !IsSingleSelection && (Restriction & MapServiceRestriction.ResetMultipleRestricted) != MapServiceRestriction.ResetMultipleRestricted || (IsSingleSelection && _device.IsAccessible && (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available);
        }

        /// <summary>
        /// Virtual so derived services can change the rule. A residential HSU or a BTS running as
        /// HbsDr is never offered Update Service.
        /// </summary>
        protected virtual bool IsUpdateServiceAvailable(eReadOnlyStates st)
        {
            if (!(_device is ICpeRemote))
            {
                return false;
            }
            return IsSingleSelection && LinkStateIsRegisteredOrRegPassive 
                && !GlobalMethods.IsResidentialHsu(((ICpeRemote)_device).MobilityTypeInCpe)
                && BtsTranceiving && _bts.HbsType != HbsOperationType.HbsDr
                && (_device.ReadOnlyModeState & st) == eReadOnlyStates.Available;
        }

        /// <summary>
        /// The same registration dialogs are reused to edit service on an already registered CPE,
        /// chosen by BTS generation and bandwidth mode.
        /// </summary>
        protected virtual void ShowUpdateServiceDialog()
        {
            if (_bts.Support.Gen4Supported)
            {
                IoC.Get<IWindowManager>()
                    .ShowDialog(new RegisterGen4CpeViewModel(_device as ICpeRemote));
            }
            else if (_bts.Support.DynamicBandwidthAllocation)
            {
                IoC.Get<IWindowManager>()
                    .ShowDialog(new RegisterCpeDbaViewModel(_device as ICpeRemote));
            }
            else
            {
                IoC.Get<IWindowManager>()
                    .ShowDialog(new RegisterCpeViewModel(_device as ICpeRemote));
            }
        }

        /// <summary>
        /// The window opens when either the device is accessible and supports PM, or the BTS
        /// supports PM. Otherwise a feature-not-supported message is shown.
        /// </summary>
        protected override void ShowPerfMonWindow()
        {
            if ((_device.IsAccessible && _device.Support.PmSupported) || _bts.Support.PmSupported)
            {
                IoC.Get<IWindowFactory>().CreateOrShowWindow<PerformanceViewModel>(_device, null, null);
            }
            else
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, _settings.ManagerName);
            }
        }

        /// <summary>
        /// Static so other code can deregister without a service instance. It takes the BTS from
        /// the data access sector instead of the instance field, and a CpeRegistered link state
        /// only shows a message without opening the dialog.
        /// </summary>
        internal static void DeregisterDevice(ICpeRemote cpe, ResultCallback<IUIResponse> callback)
        {
            var bts = IoC.Get<IDataAccess>().Sector.Bts;
            if (cpe.LinkState == BLConsts.eCpeStates.CpeRegistered)
            {
                MessageBoxViewModel.Show("HSU already unregistered.", DEREGISTER_HSU);
                return;
            }
            var dialog = new DeregisterWithSuspendDialogViewModel(bts, cpe);
            IoC.Get<IWindowManager>().ShowDialog(dialog);
        }

        /// <summary>
        /// Same two-step pattern as SendAuthorizationNowRequest, but it issues a SET request and
        /// reports through the caller's callback.
        /// </summary>
        internal static void SetOperation(IBts bts, ResultCallback<IUIResponse> callback, BLConsts.CpeOperationCmd cpeOperationCmd)
        {
            bts.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOperationCmd.ToString());
            bts.SetDataRequest(BLConsts.eMPBLInterrupts.SET, callback);
        }

    }
}
