namespace PelveTro.Extensions
{
    using System.Collections.Generic;
    using System.Linq.Expressions;
    using System.Windows;
    using System.Windows.Input;
    using Caliburn.Micro;
    using LogoFX.Data;
    using LogoFX.Infra;
    using LogoFX.ViewModels;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALIntefaces;
    using PelveTro.Dialogs.ViewModels;
    using BraveRo.Dialogs.ViewModels;

    /// <summary>
    ///     An implementation of <see cref="ICommandsService" /> that provides commands relevant to a <see cref="IDevice" />
    ///     object to the clients.
    /// </summary>
    internal class DeviceCommandServiceBase : Model, ICommandsService
    {
        protected readonly IRuntimeSettings _settings;
        protected readonly bool _isReadOnlyModeActivated;

        /// <summary>
        /// Default read-only mask, combined bit by bit with a device's ReadOnlyModeState; derived
        /// classes can pass it to IsResetAvailable.
        /// </summary>
        protected const eReadOnlyStates ALL_READ_ONLY_STATES = (eReadOnlyStates)121;

        /// <summary>
        ///     The device.
        /// </summary>
        protected readonly IDevice _device;

        /// <summary>
        ///     The commands that this service provides.
        /// </summary>
        protected List<ICommandItem> _commandsList;

        /// <summary>
        ///     The restriction.
        /// </summary>
        GlobalConsts.SelectionRestriction _restriction;

        /// <summary>
        ///     Gets the commands that this service provides.
        /// </summary>
        public IList<ICommandItem> CommandsList
        {
            get
            {
                // Built lazily on first read, so a derived class's overridden InitiateCommands and
                // the command properties it reads run after construction finishes.
                if (_commandsList == null)
                {
                    InitiateCommands();
                }

                return _commandsList;
            }
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="T: DeviceCommandServiceBase" /> class.
        /// </summary>
        /// <param name="device">
        ///     The device.
        /// </param>
        internal DeviceCommandServiceBase(IDevice device)
        {
            // Read-only mode is captured once at construction; a later change in the runtime
            // settings is not seen by this instance.
            _settings = IoC.Get<IRuntimeSettings>();
            _isReadOnlyModeActivated = _settings.IsReadOnlyMode;
            _device = device;
        }

        /// <summary>
        ///     Gets whether the restriction allows a single selection.
        /// </summary>
        public bool IsSingleSelection
        {
            get
            {
                // Only None counts as single selection; any other restriction value disables the
                // commands that test IsSingleSelection.
                return Restriction == GlobalConsts.SelectionRestriction.None;
            }
        }

        /// <summary>
        ///     If device is cpe return true when it is in 'Registered' or 'registered-passive' state
        /// </summary>
        public bool LinkStateIsRegisteredOrRegPassive
        {
            get
            {
                var cpe = _device as ICpeRemote;
                if (cpe == null)
                {
                    return false;
                }

                // UnderReset is counted as registered too, so a unit still shows as linked while a
                // reset is in progress.
                return cpe.LinkState == BLConsts.eCpeStates.Registered ||
                    cpe.LinkState == BLConsts.eCpeStates.RegisteredPassive ||
                    cpe.LinkState == BLConsts.eCpeStates.UnderReset;
            }
        }

        /// <summary>
        ///     Gets the open performance monitor command.
        /// </summary>
        public ICommand PerformanceMonitorCommand
        {
            get
            {
                // Each read of this property builds a new command; its enabled state is requeried
                // whenever Restriction raises a property change.
                return ActionCommand.When(IsPerfMonAvailable)
                    .Do(ShowPerfMonWindow)
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        /// <summary>
        ///     Gets the active alarms command.
        /// </summary>
        public ICommand ActiveAlarmsCommand
        {
            get
            {
                return ActionCommand.When(IsActiveAlarmsAvailable)
                    .Do(ShowActiveAlarmsWindow)
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        /// <summary>
        ///     Gets the recent events command.
        /// </summary>
        public ICommand RecentEventsCommand
        {
            get
            {
                return ActionCommand.When(IsRecentEventsAvailable)
                    .Do(ShowRecentEventsWindow)
                    .RequeryOnPropertyChanged(this, "Restriction");
            }
        }

        /// <summary>
        ///     Gets the device reset command.
        /// </summary>
        public virtual ICommand ResetCommand
        {
            get
            {
                // This command has no requery on Restriction, unlike the others, so its enabled
                // state may lag after the selection changes. Reset is allowed when the device
                // shares no read-only bits with the mask passed here.
                return ActionCommand.When(() => Restriction != GlobalConsts.SelectionRestriction.Multiple && IsResetAvailable((eReadOnlyStates)73))
                    .Do(ResetDevice);
            }
        }

        /// <summary>
        ///     Checks the performance monitor availability.
        /// </summary>
        /// <returns>
        ///     A <see cref="bool" />.
        /// </returns>
        protected virtual bool IsPerfMonAvailable()
        {
            // A null device or any restriction other than None disables the command, whatever the
            // device type.
            if (_device == null
                || !IsSingleSelection)
            {
                return false;
            }

            // Only base stations need to be accessible; any other device type is enabled even when
            // not accessible.
            if (_device is IBts)
            {
                return _device.IsAccessible;
            }

            return true;
        }

        /// <summary>
        ///     Checks the recent events availability.
        /// </summary>
        /// <returns>
        ///     A <see cref="bool" />.
        /// </returns>
        protected virtual bool IsRecentEventsAvailable()
        {
            return _device != null
                && _device.IsAccessible && IsSingleSelection;
        }

        /// <summary>
        ///     Checks the active alarms availability.
        /// </summary>
        /// <returns>
        ///     A <see cref="bool" />.
        /// </returns>
        protected virtual bool IsActiveAlarmsAvailable()
        {
            return _device != null
                && _device.IsAccessible && IsSingleSelection;
        }

        /// <summary>
        ///     Check reset availability considering readonly state.
        /// </summary>
        /// <returns>
        ///     A <see cref="bool" />.
        /// </returns>
        protected virtual bool IsResetAvailable(eReadOnlyStates st)
        {
            // The bitwise AND is zero only when none of the requested read-only bits are set, so a
            // zero mask always passes this test.
            return _device != null
                && _device.IsAccessible && (_device.ReadOnlyModeState & st) == eReadOnlyStates.NoRestrictions;
        }

        /// <summary>
        ///     Initiates the commands.
        /// </summary>
        protected virtual void InitiateCommands()
        {
            // The order here is the order clients receive the commands in. Each entry reads its
            // command property once, so the list keeps those command instances until it is
            // rebuilt.
            _commandsList = new List<ICommandItem>
            {
                new CommandItem(PerformanceMonitorCommand, "Performance Monitor", new PerformancoMonitorIcon()),
                new CommandItem(ActiveAlarmsCommand, "Active Alarms", new ActiveAlarmsIcon()),
                new CommandItem(RecentEventsCommand, "Recent Events", new RecentEventsIcon()),
                new CommandItem(ResetCommand, "Reset", new ResetIcon())
            };
        }

        /// <summary>
        ///     Refreshes the commands.
        /// </summary>
        protected virtual void RefreshCommands()
        {
            // A rebuild replaces the whole list, creating new command objects rather than updating
            // the existing ones.
            InitiateCommands();
        }

        /// <summary>
        ///     The show perf mon window.
        /// </summary>
        protected virtual void ShowPerfMonWindow()
        {
            // The command can be enabled for a device that has no PM support; in that case the
            // user gets a message box instead of a window.
            if (_device.Support.PmSupported)
            {
                IoC.Get<IWindowFactory>().CreateOrShowWindow<PerformanceViewModel>(_device);
            }
            else
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, _settings.ManagerName, MessageBoxButton.OK);
            }
        }

        /// <summary>
        ///     Shows the active alarms window.
        /// </summary>
        protected void ShowActiveAlarmsWindow()
        {
            // Availability of the alarms window is decided by the VlanSuppoted flag.
            if (_device.Support.VlanSuppoted)
            {
                IoC.Get<IWindowFactory>().CreateOrShowWindow<ActiveAlarmsViewModel>(_device);
            }
            else
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, _settings.ManagerName, MessageBoxButton.OK);
            }
        }

        /// <summary>
        ///     Shows the recent events window.
        /// </summary>
        protected void ShowRecentEventsWindow()
        {
            IoC.Get<IWindowFactory>().CreateOrShowWindow<RecentEventsViewModel>(_device);
        }

        /// <summary>
        ///     Resets the device.
        /// </summary>
        protected void ResetDevice()
        {
            MessageBoxResult res = MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxRUSure + " " + _device.Name + "?",
                _settings.ManagerName,
                MessageBoxButton.YesNo,
                MessageBoxImage.Question);
            if (res == MessageBoxResult.Yes)
            {
                // The data layer takes a list, so the single device is wrapped in a one-element
                // list.
                IoC.Get<IDataAccess>().DataLayer.ResetDevice(new List<IDevice>(1) { _device });
            }
        }

        /// <summary>
        ///     Gets or sets restriction.
        /// </summary>
        public GlobalConsts.SelectionRestriction Restriction
        {
            get
            {
                return _restriction;
            }
            set
            {
                _restriction = value;
                // Raising the change notification is what makes the commands that requery on
                // Restriction re-evaluate their enabled state.
                NotifyOfPropertyChange(() => Restriction);
            }
        }
    }
}
