/*
 * Command set for a remote CPE, built on CpeRemoteCommandsService. It replaces the inherited list
 * with a fixed eight-entry list and narrows the update-service rule to ICpeRemote devices. The
 * update-service dialog is chosen by BTS capability: Gen4 comes first, then dynamic bandwidth
 * allocation, with the plain mobility dialog as the fallback.
 */
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using WmuxCommonCS;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Extensions
{
    class CpeMobileRemoteCommandsService : CpeRemoteCommandsService
    {
        public CpeMobileRemoteCommandsService(IDevice device)
            : base(device)
        {

        }

        protected override void InitiateCommands()
        {
            // The list is fixed, and no entry here depends on capabilities or user type.
            _commandsList = new System.Collections.Generic.List<ICommandItem>
                               {
                                   new CommandItem(ConfigureCommand, "Configure...", new ConfigureIcon()),
                                   new CommandItem(RecentEventsCommand,"Recent Events", new RecentEventsIcon()),
                                   new CommandItem(PerformanceMonitorCommand, "Performance Monitor",new PerformancoMonitorIcon()),
                                   new CommandItem(ActiveAlarmsCommand,"Active Alarms", new ActiveAlarmsIcon()),
                                   new CommandItem(EstimateThroughputCommand, "Estimated Throughput", new EstThroughputIcon()),
                                   new CommandItem(UpdateServiceCommand, "Update Service...", new UpdateServiceIcon()),
                                   new CommandItem(ResetCommand, "Reset", new ResetIcon()),
                                   new CommandItem(DeregisterCommand, "Deregister...", new DeregisterIcon())
                               };
        }

        protected override bool IsUpdateServiceAvailable(eReadOnlyStates st)
        {
            // The type check comes first, so the as ICpeRemote conversions in
            // ShowUpdateServiceDialog run only while the command is enabled for an ICpeRemote
            // device. BtsTranceiving must also be true.
            if (_device == null || !(_device is ICpeRemote))
            {
                return false;
            }
            return IsSingleSelection && BtsTranceiving && (_device.ReadOnlyModeState & st) == 0;
        }

        protected override void ShowUpdateServiceDialog()
        {
            // Gen4 is tested first, so a BTS that reports both Gen4 and dynamic bandwidth
            // allocation gets the Gen4 dialog.
            if (_bts.Support.Gen4Supported)
            {
                IoC.Get<IWindowManager>().ShowDialog(new UpdateMobilityServiceGen4ViewModel(_device as ICpeRemote));
                return;
            }
            if (_bts.Support.DynamicBandwidthAllocation)
            {
                IoC.Get<IWindowManager>().ShowDialog(new UpdateMobilityServiceDbaViewModel(_device as ICpeRemote));
                return;
            }
            IoC.Get<IWindowManager>().ShowDialog(new UpdateMobilityServiceViewModel(_device as ICpeRemote));
        }
    }
}
