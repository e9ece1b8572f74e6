/*
 * Builds the command list for a base station device. Each public command pairs an availability
 * predicate, passed to ActionCommand.When, with an action that logs the step and then opens a
 * dialog, a window or a confirmation. Most predicates combine the same checks: a non-null device,
 * a single selection, accessibility, the BTS status and a mask of read-only views.
 * InitiateCommands assembles the list from these commands and inherited ones, then inserts
 * optional entries by device capability and user type. Deactivation is asynchronous: after a Yes
 * confirmation it sends a request, and the outcome is reported in DeactivationCallback.
 */
using PelveTro.BTS.ViewModels;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using PelveTro.Dialogs.ViewModels.ServiceCategory;
using PelveTro.MainScreen.ViewModels;
using BrireNor.WinForm;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Extensions
{
    /// <summary>
    /// The casts to IBts assume the device is of that type, which is what the constructor accepts;
    /// IBtsSector is tested with is only inside InitiateCommands, while the restriction table code
    /// casts to it directly.
    /// </summary>
    internal class BtsCommandsService : DeviceCommandServiceBase
    {
        public BtsCommandsService(IBts device)
            : base(device)
        {
        }

        /// <summary>
        /// Each getter builds and returns a new command object on every read, so enablement rests
        /// only on the predicate given to When.
        /// </summary>
        public ICommand ConfigureBtsCommand
        {
            get
            {
                return ActionCommand.When(IsConfigureBtsAvailable).Do(() =>
                    {
                        ErrorLogger.addToLog("Open dialog", "Bts Configuration");
                        IoC.Get<IWindowManager>().ShowDialog(new BtsConfigurationViewModel((IBts)_device));
                    });
            }
        }

        public ICommand ChangeBandCommand
        {
            get
            {
                // The mask names four read-only views, and the command is enabled only while none
                // of those bits is set in the device's ReadOnlyModeState.
                return ActionCommand.When(() => IsChangeBandAvailable(eReadOnlyStates.ConfigOnlyView | eReadOnlyStates.AlarmView | eReadOnlyStates.PerformanceView | eReadOnlyStates.TestView))
                    .Do(() =>
                    {
                        ErrorLogger.addToLog("Open dialog", "Change Band from Bts");
                        IoC.Get<IWindowManager>().ShowDialog(new ChangeBandViewModel(_device));
                    });
            }
        }

        public ICommand BridgeTableCommand
        {
            get
            {
                // Enablement reuses the deactivate predicate, so this entry is disabled while the
                // BTS status is NotActive.
                return ActionCommand.When(() => IsDeactivateAvailable(eReadOnlyStates.ConfigOnlyView | eReadOnlyStates.AlarmView | eReadOnlyStates.PerformanceView | eReadOnlyStates.TestView))
                    .Do(ShowBridgeTableWindow);
            }
        }

        public ICommand DeactivateCommand
        {
            get
            {
                return ActionCommand.When(() => IsDeactivateAvailable(eReadOnlyStates.ConfigOnlyView | eReadOnlyStates.AlarmView | eReadOnlyStates.PerformanceView | eReadOnlyStates.TestView))
                    .Do(() => Deactivate((IBts)_device));
            }
        }

        public ICommand RestrictionCommand
        {
            get
            {
                return ActionCommand.When(IsRestrictionTableAvailable)
                    .Do(RestrictionTableInitialization);
            }
        }

        public ICommand ActivationCommand
        {
            get
            {
                return ActionCommand.When(() => IsActivationAvailable(eReadOnlyStates.ConfigOnlyView | eReadOnlyStates.AlarmView | eReadOnlyStates.PerformanceView | eReadOnlyStates.TestView))
                    .Do(() =>
                    {
                        ErrorLogger.addToLog("Open dialog", "Activation wizard");
                        IoC.Get<IWindowManager>().ShowDialog(new ActivationWizardViewModel(_device));
                    });
            }
        }

        public ICommand SpectrumViewCommand
        {
            get { return ActionCommand.When(IsSpectrumViewAvailable).Do(SpectrumView); }
        }

        public ICommand EstimateThroughputCommand
        {
            get { return ActionCommand.When(() => IsEstimateThroughputAvailable(eReadOnlyStates.ConfigOnlyView | eReadOnlyStates.AlarmView | eReadOnlyStates.PerformanceView | eReadOnlyStates.TestView)).Do(EstimateTput); }
        }

        public ICommand ServiceCategoriesCommand
        {
            get
            {
                // Unlike the other predicates, this one does not require a single selection.
                return ActionCommand.When(() => _device != null && _device.IsAccessible)
                    .Do(ShowServiceConfigurationsDialog);
            }
        }

        private bool IsSpectrumViewAvailable()
        {
            return IsSingleSelection && _device != null && _device.IsAccessible;
        }

        private bool IsActivationAvailable(eReadOnlyStates st)
        {
            return _device != null && IsSingleSelection && _device.IsAccessible &&
                   (_device.ReadOnlyModeState & st) == 0;
        }

        private bool IsDeactivateAvailable(eReadOnlyStates st)
        {
            // Besides the shared checks, the BTS may be in any status except NotActive.
            return _device != null && IsSingleSelection && (((IBts)_device).Status != BLConsts.eBtsStates.NotActive) && _device.IsAccessible
                   && (_device.ReadOnlyModeState & st) == 0;
        }

        private bool IsEstimateThroughputAvailable(eReadOnlyStates st)
        {
            // Only the MaintenanceActive and ServiceActive statuses qualify, and any other status
            // disables the throughput estimate.
            return _device != null && IsSingleSelection && ((((IBts)_device).Status == BLConsts.eBtsStates.MaintenanceActive) || (((IBts)_device).Status == BLConsts.eBtsStates.ServiceActive))
                && _device.IsAccessible && (_device.ReadOnlyModeState & st) == 0;
        }

        private bool IsChangeBandAvailable(eReadOnlyStates st)
        {
            return _device != null && IsSingleSelection && _device.IsAccessible
                && (_device.ReadOnlyModeState & st) == 0;
        }

        private bool IsRestrictionTableAvailable()
        {
            return _device != null && IsSingleSelection && _device.IsAccessible;
        }

        private bool IsConfigureBtsAvailable()
        {
            return _device != null && _device.IsAccessible && IsSingleSelection;
        }

        /// <summary>
        /// Alarms stay reachable for a BTS in Maintenance status even when it is not accessible.
        /// The early return on a null device or multiple selection also keeps the IBts cast from
        /// running on null.
        /// </summary>
        protected override bool IsActiveAlarmsAvailable()
        {
            if (_device == null || !IsSingleSelection)
            {
                return false;
            }
            return _device.IsAccessible || ((IBts)_device).Status == BLConsts.eBtsStates.Maintenance;
        }

        protected override bool IsResetAvailable(eReadOnlyStates st)
        {
            if (_device == null || !IsSingleSelection)
            {
                return false;
            }
            // Same rule as active alarms, with the read-only view mask added on top.
            return (_device.IsAccessible || ((IBts)_device).Status == BLConsts.eBtsStates.Maintenance) &&
                   ((_device.ReadOnlyModeState & st) == 0);
        }

        private void RestrictionTableInitialization()
        {
            // The dialog opens only if the sector has at least one CPE whose link state is
            // Registered, HsuModeChange, RfOff or Active.
            if (!IoC.Get<IDataAccess>().Sector.Cpes.Any(
                cpe =>
                cpe.LinkState == BLConsts.eCpeStates.Registered
                || cpe.LinkState == BLConsts.eCpeStates.HsuModeChange
                || cpe.LinkState == BLConsts.eCpeStates.RfOff
                || cpe.LinkState == BLConsts.eCpeStates.Active)
               )
            {
                MessageBoxViewModel.Show("No HSUs are registered.", "MessageBox");
                return;
            }
            ErrorLogger.addToLog("Open dialog", "Restriction table");

            // The initializer window loads the data first, and the table window is created only
            // from its DataInitialized event, using the initializer's MasterCollection and
            // PortConnections.
            RestrictionTableInitializerViewModel tempWindow = new RestrictionTableInitializerViewModel((IBtsSector)_device);
            tempWindow.DataInitialized += () =>
            {
                if (!tempWindow.IsCanceled)
                {
                    // IsCanceled is set before the table is built, so any later DataInitialized
                    // raise skips this block and one initializer opens at most one table.
                    tempWindow.IsCanceled = true;
                    RestrictionTableViewModel restTable = new RestrictionTableViewModel((IBtsSector)_device
                    , tempWindow.MasterCollection
                    , tempWindow.PortConnections);
                    // The initializer stays open until the table reports DataLoaded, and it is
                    // closed then only if it is still active.
                    restTable.DataLoaded += () =>
                    {
                        if (tempWindow.IsActive)
                        {
                            tempWindow.TryClose();
                        }
                    };
                    IoC.Get<IWindowManager>().ShowWindow(restTable);
                }
            };
            // The handler is attached before the window is shown, so a DataInitialized raised
            // while the window opens cannot be missed.
            IoC.Get<IWindowManager>().ShowWindow(tempWindow);
        }

        private void EstimateTput()
        {
            // This is the same kind of guard as the connection table, but RfOff links do not
            // count: only Registered, Active or HsuModeChange CPEs allow an estimate.
            if (!IoC.Get<IDataAccess>().Sector.Cpes.Any(cpe => cpe.LinkState == BLConsts.eCpeStates.Registered || cpe.LinkState == BLConsts.eCpeStates.Active || cpe.LinkState == BLConsts.eCpeStates.HsuModeChange))
            {
                MessageBoxViewModel.Show("No registered links are available", GlobalResource.genMsg_estimatedThroughputMenu);
                return;
            }
            ErrorLogger.addToLog("Open dialog", "Estimate t-put from Bts");
            IoC.Get<IWindowManager>().ShowDialog(new EstimateTputViewModel((IBts)_device));
        }

        private void Deactivate(IBts device)
        {
            MessageBoxResult res;
            if (_settings.IpAddress.Equals("255.255.255.255"))
            {
                res = MessageBoxViewModel.ShowBroadcastWithSerialMessage("Are you sure you want to Deactivate the HBS?" + Environment.NewLine + "All services will be stopped.", device.Product.SerialNumber, "HBS Deactivation");
            }
            else
            {
                res = MessageBoxViewModel.Show("Are you sure you want to Deactivate the HBS?" + Environment.NewLine + "All services will be stopped.", "HBS Deactivation", MessageBoxButton.YesNo, MessageBoxImage.Warning);
            }
            // Nothing is sent unless the user answers Yes. The attribute value is set on the
            // device object first, then SetDataRequest is issued, and its completion arrives in
            // DeactivationCallback.
            if (res == MessageBoxResult.Yes)
            {
                ErrorLogger.addToLog("Execute action", "Deactivate Bts");
                device.SetAttributeData(MibAttributes.BtsOpMode, 1);
                device.SetDataRequest(BLConsts.eMPBLInterrupts.System, DeactivationCallback);
            }
        }

        /// <summary>
        /// A null argument or an error in the response only writes a trace line, an SNMP error
        /// status shows a failure message, and a NoError reply shows nothing.
        /// </summary>
        internal void DeactivationCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                System.Diagnostics.Trace.WriteLine("ERROR: Callback received with an Error.");
                return;
            }
            if (e.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoError)
            {
                MessageBoxViewModel.Show("HBS deactivation failed.", "HBS Deactivation");
            }
        }

        private void SpectrumView()
        {
            if (_device.Support.SpectrumSupported)
            {
                // The list starts with the sector's BTS taken from IDataAccess, not this command's
                // device, followed by each accessible CPE of that sector. For example, a sector
                // with three CPEs of which two are accessible yields three devices.
                var devices = new System.Collections.Generic.List<IDevice> { IoC.Get<IDataAccess>().Sector.Bts };
                devices.AddRange(IoC.Get<IDataAccess>().Sector.Cpes.Where(cpe => cpe.IsAccessible));
                ErrorLogger.addToLog("Open dialog", "Spectrum from Bts");
                IoC.Get<IWindowFactory>().CreateOrShowWindow<ISpectrumMainWindow>(devices);
            }
            else
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, _settings.ManagerName);
            }

        }

        private void ShowServiceConfigurationsDialog()
        {
            // The cast to object gives the conditional operator a common type for the two view
            // models. A Professional HBS type selects ServiceCategoriesViewModel, any other type
            // the residential one, and both receive this service.
            IoC.Get<IWindowManager>().ShowDialog(((IBts)_device).HbsType == HbsOperationType.Professional ? (object)new ServiceCategoriesViewModel(this) : new ResidentialServiceCategoriesViewModel(this));
        }

        private void ShowBridgeTableWindow()
        {
            MessageBoxViewModel.Show("showbridgetable new command", "MessageBox");
        }

        protected override void InitiateCommands()
        {
            // There are nine base entries. The optional ones below are inserted relative to the
            // end, so Reset and Deactivate stay last.
            _commandsList = new System.Collections.Generic.List<ICommandItem>
                               {
                                   new CommandItem(ConfigureBtsCommand, "Configure", new ConfigureIcon()),
                                   new CommandItem(RecentEventsCommand, "Recent Events", new RecentEventsIcon()),
                                   new CommandItem(PerformanceMonitorCommand, "Performance Monitor",new PerformancoMonitorIcon()),
                                   new CommandItem(ActiveAlarmsCommand,"Active Alarms", new ActiveAlarmsIcon()),
                                   new CommandItem(SpectrumViewCommand, "Spectrum View", new SpectrumViewIcon()),
                                   new CommandItem(RestrictionCommand, "HSU Connection Table", new RestrictionTableIcon()),
                                   new CommandItem(BridgeTableCommand, "Bridge Table", new BridgeTableIcon()),
                                   new CommandItem(ResetCommand, "Reset", new ResetIcon()),
                                   new CommandItem(DeactivateCommand, "Deactivate", new DeactivateIcon())
                               };
            if ((_device is IBtsSector) && !((IBts)_device).Support.Gen4Supported)
            {
                // With the nine base items, Count - 3 is 6, which places this entry just before
                // Bridge Table. Each insert grows Count by one, so the Change Band insert also
                // lands just before Bridge Table, after Estimated Throughput when that was added.
                _commandsList.Insert(_commandsList.Count - 3, new CommandItem(EstimateThroughputCommand, "Estimated Throughput", new EstThroughputIcon()));
            }
            // Change Band is offered to every user type except Operator and Factory.
            if (_settings.UserType != GlobalConsts.eUserType.Operator && _settings.UserType != GlobalConsts.eUserType.Factory)
            {
                _commandsList.Insert(_commandsList.Count - 3, new CommandItem(ChangeBandCommand, "Change Band", new ChangeBandIcon()));
            }
            if ((_device is IBtsSector) && ((IBts)_device).Support.RadiusSupported && ((IBtsSector)_device).Radius.IsFeatureAllowed)
            {
                // Count - 2 places Service Categories after Bridge Table and before Reset,
                // whichever optional entries were added above.
                _commandsList.Insert(_commandsList.Count - 2, new CommandItem(ServiceCategoriesCommand, "Service Categories", new ServicesCategories()));
            }
        }
    }
}
